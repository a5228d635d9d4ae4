namespace TM59Wizard.Panels
{
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Data;
    using System.Linq;
    using System.Text;
    using System.Windows.Forms;
    using System.IO;
    using System.Xml.Linq;

    using EDSL.Controls.Tree;
    using EDSL.Controls.Tree.NodeControls;
    using TM59Wizard.Data;



    public partial class pnlCreationandSimulation : pnlBase
    {
        public pnlCreationandSimulation()
        {
            this.InitializeComponent();
            this.tbdSetup.DoWork += this.tbdSetup_DoWork;
            this.tbdSetup.RunWorkerCompleted += this.tbdSetup_RunWorkerCompleted;

           
            this.tvwProgress.Columns[0].Header = Other.RM.GetString("pnlCAndS_tvwProgress_Column0");
            this.tvwProgress.Columns[1].Header = Other.RM.GetString("pnlCAndS_tvwProgress_Column1");
            this.tvwProgress.Columns[2].Header = Other.RM.GetString("pnlCAndS_tvwProgress_Column2");
            this.tvwProgress.Columns[3].Header = Other.RM.GetString("pnlCAndS_tvwProgress_Column3");

            this.lblRun.Text = Other.RM.GetString("pnlCAndS_lblRuns");

            this.btnStart.Text = Other.RM.GetString("pnlCAndS_btnStart");

        }

        TreeModel model;
        BackgroundWorker tbdSetup = new BackgroundWorker();
        string newFolderPath;

        #region Initialise and Background Tasks
        public override bool Initialise()
        {
            this.model = new TreeModel();
            this.tvwProgress.Model = model;

            //Choose Default run name.
            int counter = 1;
            bool done = true;
            string newRunName = null;
            while (done)
            {
                newRunName = Other.RM.FmtStr("pnlCAndS_NewRun", counter.ToString());
                if (Directory.Exists(Path.Combine(Path.GetDirectoryName(MainTBD.MainTBDFilePath), "TM59Runs", newRunName)))
                {
                    counter++;
                }
                else
                {
                    this.txtRunName.Text = newRunName;
                    done = false;
                }
            }

            //Disable Buttons
            RaiseButtonChangeRequest(this, new WzdEventArgs.ButtonChangeRequestEventArgs(EDSL.Controls.Wizard.WizardForm.TWizardsButtons.Run));
            return true;
        }

        private void tbdSetup_DoWork(object sender, DoWorkEventArgs e)
        {
            //Creates base file to work from.
            string fn = Path.Combine(this.newFolderPath, Path.GetFileNameWithoutExtension(MainTBD.MainTBDFilePath) + "_base.tbd");
            MainTBD.copyMainTBD(fn);

            //Opens Base file.
            HelperTBD tbd = new HelperTBD(fn, this);
            tbd.UnassignExistingICs();
            tbd.CreateTM59ICs();
            tbd.Save();
            tbd.Close();

            //Removes blinds if option selected.
            bool removeBlinds = DataStorage.optionsArgs.removeBlinds;

            //Creates save files for weatherfiles selected.
            foreach (string s in DataStorage.optionsArgs.selectedWeatherfiles)
            {
                fn = tbd.Filepath.Replace("_base.tbd", string.Format("_{0}.tbd", s));
                tbd.copyTBD(fn);
                HelperTBD newTBD = new HelperTBD(fn, this);
                newTBD.changeWeatherData(DataStorage.galdaviaData.GetWeatherYear(s));
                newTBD.Save();

                DataStorage.simulateList.Add(newTBD);
                this.Invoke((MethodInvoker)(() => this.model.Nodes.Add(new SimulationNode(newTBD))));

                newTBD.ProgressChanged += new HelperTBD.HelperTBDProgressChangedEventHandler(newTBD_ProgressChanged);
                newTBD.Done += new HelperTBD.HelperTBDAllSimulationsDoneEventHandler(newTBD_Done);

                
                if (removeBlinds)
                {
                    fn = newTBD.Filepath.Replace(".tbd", "_noBlinds.tbd");
                    tbd.copyTBD(fn);
                    HelperTBD newTBDNoBlinds = new HelperTBD(fn, this);
                    newTBDNoBlinds.changeWeatherData(DataStorage.galdaviaData.GetWeatherYear(s));
                    newTBDNoBlinds.RemoveBlinds();
                    newTBDNoBlinds.Save();

                    DataStorage.simulateList.Add(newTBDNoBlinds);
                    this.Invoke((MethodInvoker)(() => this.model.Nodes.Add(new SimulationNode(newTBDNoBlinds))));

                    newTBDNoBlinds.ProgressChanged += new HelperTBD.HelperTBDProgressChangedEventHandler(newTBD_ProgressChanged);
                    newTBDNoBlinds.Done += new HelperTBD.HelperTBDAllSimulationsDoneEventHandler(newTBD_Done);
                }




            }
        }

        private void tbdSetup_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            if (e.Error != null)
            {
                MessageBox.Show(e.Error.Message.ToString(), Other.RM.GetString("Error_Error"), MessageBoxButtons.OK, MessageBoxIcon.Error);
                DataStorage.simulateList.Clear();
                this.model.Nodes.Clear();
                this.btnStart.Enabled = true;
                RaiseButtonChangeRequest(this, new WzdEventArgs.ButtonChangeRequestEventArgs(EDSL.Controls.Wizard.WizardForm.TWizardsButtons.Run));
                return;
            }
            
            this.tvwProgress.Refresh();

            int maxThreads = Environment.ProcessorCount;
            int i = 0;
            while (i < Math.Max(1, maxThreads - 1))
            {
                if (i == DataStorage.simulateList.Count)
                {
                    break;
                }
                DataStorage.simulateList[i].Simulate();
                i++;
            }
            
        }


        #endregion
        #region Event Handelers

        private void newTBD_ProgressChanged()
        {
            this.tvwProgress.Invalidate();
        }

        private void newTBD_Done()
        {
            if (DataStorage.anySimError)
            {
                foreach (HelperTBD tbd in DataStorage.failedSimList)
                {
                    DataStorage.simulateList.Remove(tbd);
                }

                //If all have failed, then don't let progress.
                if (DataStorage.simulateList.Count == 0)
                {
                    MessageBox.Show(Other.RM.GetString("pnlCandS_AllSimsFailed"), Other.RM.GetString("Error_Error"), MessageBoxButtons.OK, MessageBoxIcon.Error);
                    return;
                }
                else
                {
                    MessageBox.Show(Other.RM.FmtStr("pnlCandS_SomeSimFailed", DataStorage.failedSimList.Count.ToString(), DataStorage.simulationsComplete.ToString()), Other.RM.GetString("Error_Error"), MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }

            

            RaiseButtonChangeRequest(this, new WzdEventArgs.ButtonChangeRequestEventArgs(EDSL.Controls.Wizard.WizardForm.TWizardsButtons.CreationandSimulationDone));
        }

        #endregion
        #region Other

        private void btnStart_Click(object sender, EventArgs e)
        {
            //Checks to see if the run name is acceptable
            if (txtRunName.Text == null || txtRunName.Text == "")
            {
                MessageBox.Show(Other.RM.GetString("pnlCAndS_Error_RunNameNotSet"), Other.RM.GetString("Error_Error"), MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }
            //Checks if the folder exists. If it does, try to delete it. If it cannot, then raise an error.
            char[] invalidFileCharacters = Path.GetInvalidFileNameChars();
            foreach (char c in invalidFileCharacters)
            {
                if (txtRunName.Text.Contains(c))
                {
                    MessageBox.Show(Other.RM.FmtStr("pnlCAndS_Error_IvalidCharacter", c.ToString()), Other.RM.GetString("Error_Error"), MessageBoxButtons.OK, MessageBoxIcon.Error);
                    return;
                }
            }
            this.newFolderPath = Path.Combine(Path.GetDirectoryName(MainTBD.MainTBDFilePath), "TM59Runs", txtRunName.Text);
            if (Directory.Exists(newFolderPath))
            {
                if (MessageBox.Show(Other.RM.FmtStr("pnlCAndS_Warning_OverwriteRun", txtRunName.Text), Other.RM.GetString("Warning_Warning"), MessageBoxButtons.YesNo, MessageBoxIcon.Warning) == DialogResult.Yes)
                {
                    try
                    {
                        Directory.Delete(newFolderPath, true);
                        Directory.CreateDirectory(newFolderPath);
                    }
                    catch (Exception)
                    {
                        MessageBox.Show(Other.RM.FmtStr("pnlCAndS_Error_CannotOverwrite", newFolderPath), Other.RM.GetString("Error_Error"), MessageBoxButtons.OK, MessageBoxIcon.Error);
                        return;
                    }
                }
                else
                {
                    return;
                }
            }
            else
            {
                try
                {
                    Directory.CreateDirectory(newFolderPath);
                }
                catch (Exception)
                {
                    MessageBox.Show(Other.RM.FmtStr("pnlCAndS_Error_CannotCreateDir", newFolderPath), Other.RM.GetString("Error_Error"), MessageBoxButtons.OK, MessageBoxIcon.Error);
                    return;
                }
            }

            if (File.Exists(MainTBD.ReoGridSavePath))
            {
                try
                {
                    File.Copy(MainTBD.ReoGridSavePath, Path.Combine(newFolderPath, Path.GetFileName(MainTBD.ReoGridSavePath).Replace("T59", "xlsx")));
                }
                catch { }
            }

            this.btnStart.Enabled = false;
            RaiseButtonChangeRequest(this, new WzdEventArgs.ButtonChangeRequestEventArgs(EDSL.Controls.Wizard.WizardForm.TWizardsButtons.None));
            tbdSetup.RunWorkerAsync();
        }


        #endregion
    }

    public class SimulationNode : Node
    {
        private HelperTBD thisTBD;

        

        public SimulationNode(HelperTBD TBD)
        {
            this.thisTBD = TBD;
        }

        public string FileName
        {
            get
            {
                if (this.thisTBD != null)
                {
                    return Path.GetFileName(this.thisTBD.Filepath);
                }
                else
                {
                    return "-";
                }
            }
        }
        public string StartTime
        {
            get
            {
                if (!this.thisTBD.SimStartTime.HasValue)
                {
                    return "-";
                }
                else
                {
                    return this.thisTBD.SimStartTime.Value.ToString("HH:mm:ss");
                    
                }
            }
        }
        
        public string EndTime
        {
            get
            {
                if (!this.thisTBD.SimEndTime.HasValue)
                {
                    return "-";
                }
                else
                {
                    return this.thisTBD.SimEndTime.Value.ToString("HH:mm:ss");
                }
            }

        }
        public string SimStage
        {
            get
            {
                return this.thisTBD.ProgressString;
            }
        }





    }
}
