using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

using Gigasoft.ProEssentials;
using Gigasoft.ProEssentials.Enums;
using DaylightAnalysis;

namespace DaylightAnalysisWizard.Other_Controls
{
    public partial class ctrl3DView : UserControl
    {
        /// <summary>
        /// Sends the rotation and viewing height when the user scrolls, so other views can match
        /// this one.
        /// </summary>
        public delegate void viewChangedEventHandler(ctrl3DView sender, int degreeRotation, int viewHeight);

        public event viewChangedEventHandler ViewChanged;
        public ctrl3DView()
        {


            InitializeComponent();
            // Clears leftover data and settings before the event handlers are attached.
            pe3do1.PeFunction.Reset();

            //Detect scroll events on the graph to update any way vectors
            pe3do1.PeVertScroll += new Pe3do.VertScrollEventHandler(RotationHeightChangedEventhandler);
            pe3do1.PeHorzScroll += new Pe3do.HorzScrollEventHandler(RotationHeightChangedEventhandler);

        }

        public void RotationHeightChangedEventhandler(object sender, EventArgs e)
        {
            if (ViewChanged != null)
            {
                // Read after the scroll, so the values are the new view.
                ViewChanged(this, pe3do1.PePlot.DegreeOfRotation, pe3do1.PePlot.ViewingHeight);
            }

        }
        public void makeNice()
        {




            // configure object behavior
            pe3do1.PeConfigure.RenderEngine = RenderEngine.Hybrid;

            // Color
            pe3do1.PeColor.BitmapGradientMode = true;
            pe3do1.PeColor.QuickStyle = QuickStyle.MediumLine;
            pe3do1.PeLegend.ContourLegendPrecision = ContourLegendPrecision.OneDecimal;

            // Initialize and Setup Scale
            pe3do1.PeFunction.ReinitializeResetImage();
            pe3do1.PePlot.ViewingHeight = 50;

            // force Y axis value 
            pe3do1.PeGrid.Configure.ManualYAxisLine = 2.0;
            pe3do1.PeGrid.Configure.ManualScaleControlY = ManualScaleControl.MinMax;
            // Fixes the vertical axis to -1..1, the range of difference values.
            pe3do1.PeGrid.Configure.ManualMinY = -1;
            pe3do1.PeGrid.Configure.ManualMaxY = 1;

            // other cosmetic items
            pe3do1.PeFont.MainTitle.Font = "Cambria";
            pe3do1.PeUserInterface.Allow.Customization = false;//disable right-click display

            //force refresh of graph
            pe3do1.Refresh();


        }


        public void setTitle(string Title)
        {
            pe3do1.PeString.MainTitle = Title;
        }
        /// <summary>
        /// Same -1/0/1 classification as the 2D view, but the value goes on Y (height) and the Y
        /// coordinate on Z.
        /// </summary>
        public void makeDiffGraph(List<EFZPoint> existing, List<EFZPoint> proposed, double targetLux)
        {
            //make the graph.
            List<EFZPoint> difference = new List<EFZPoint>();

            //For each point, find the diff in value.
            for (int i = 0; i < existing.Count; i++)
            {
                EFZPoint eP = existing[i];
                EFZPoint pP = proposed[i];
                EFZPoint dP = new EFZPoint(existing[i].X, existing[i].Y);

                //If the existing point meets the target and the proposed point does not, set value to -1.
                if (eP.V >= targetLux && pP.V <= targetLux)
                {
                    dP.V = -1;
                }

                //If the proposed point meets the target and the existing point does not, set value to 1.
                else if (eP.V <= targetLux && pP.V >= targetLux)
                {
                    dP.V = 1;
                }

                else
                {
                    dP.V = 0;
                }

                difference.Add(dP);

            }



            //work out the gridpoints in X and Y. Only want values in each once!
            List<double> xGP = new List<double>();
            List<double>yGP = new List<double>();
            Pe3do pesgo1 = this.pe3do1;
            foreach (EFZPoint p in difference)
            {
                if(!xGP.Contains(p.X))
                {
                    xGP.Add(p.X);
                }

                if (!yGP.Contains(p.Y))
                {
                    yGP.Add(p.Y);
                }
            }




            int gridpoints_x = xGP.Count;
            int gridpoints_y = yGP.Count;


            pesgo1.PeData.Points = gridpoints_y;
            pesgo1.PeData.Subsets = gridpoints_x;

            //Put data in the graph.
            for (int i = 0; i < gridpoints_x; i++)
            {
                for (int j = 0; j < gridpoints_y; j++)
                {

                    pesgo1.PeData.X[i, j] = (float)xGP[i];
                    pesgo1.PeData.Z[i, j] = (float)yGP[j];


                    //Set the graph value to the value in the point at in the given coordination (strange, yes, but it works);
                    pesgo1.PeData.Y[i, j] = (float)getValueAtCoordinate(xGP[i], yGP[j], difference);

                   

                }

            }


        }

        private void addGridDataToGraph(EFZGrid grid)
        {
            // Resets first so the point and subset counts from the last grid do not carry over.
            pe3do1.PeFunction.Reset();

            //work out the gridpoints in X and Y. Only want values in each once!
            List<double> xGP = new List<double>();
            List<double> yGP = new List<double>();
            Pe3do pesgo1 = this.pe3do1;
            foreach (EFZPoint p in grid.Points)
            {
                if (!xGP.Contains(p.X))
                {
                    xGP.Add(p.X);
                }

                if (!yGP.Contains(p.Y))
                {
                    yGP.Add(p.Y);
                }
            }




            int gridpoints_x = xGP.Count;
            int gridpoints_y = yGP.Count;


            pesgo1.PeData.Points = gridpoints_y;
            pesgo1.PeData.Subsets = gridpoints_x;

            //Put data in the graph.
            for (int i = 0; i < gridpoints_x; i++)
            {
                for (int j = 0; j < gridpoints_y; j++)
                {

                    pesgo1.PeData.X[i, j] = (float)xGP[i];
                    pesgo1.PeData.Z[i, j] = (float)yGP[j];


                    //Set the graph value to the value in the point at in the given coordination (strange, yes, but it works);
                    pesgo1.PeData.Y[i, j] = (float)grid.getValueAtCoordinate(xGP[i], yGP[j]).Value;



                }

            }

            //Refresh the graph
            pe3do1.Invalidate();
            pe3do1.PeFunction.ReinitializeResetImage();
            pe3do1.Refresh();
        }

        private  double getValueAtCoordinate(double x, double y, List<EFZPoint> pointsField)
        {
            //Get the value at coordinate x, y.

            foreach (EFZPoint p in pointsField)
            {
                if (p.X == x && p.Y == y)
                {

                    return p.V;


                }
            }
            return double.MinValue;
        }

        public void DisplayResult(LuxGrid grid)
        {

            
            EFZGrid efzGrid = new EFZGrid(grid);
            
            addGridDataToGraph(efzGrid);
        }

        /// <summary>
        /// Used to copy another view's camera; calls Refresh but not ViewChanged.
        /// </summary>
        public void SetView(int ViewingHeight, int DegreeOfRotation)
        {
            pe3do1.PePlot.ViewingHeight = ViewingHeight;
            pe3do1.PePlot.DegreeOfRotation = DegreeOfRotation;

            pe3do1.Refresh();
        }

        public int getViewingHeight()
        {
            return pe3do1.PePlot.ViewingHeight;
        }

        public int getDegreeOfRotation()
        {
            return pe3do1.PePlot.DegreeOfRotation;
        }
    }
}
