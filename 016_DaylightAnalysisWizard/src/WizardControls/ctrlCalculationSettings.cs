/*
 * Lists every used zone from the existing and proposed T3D models in a multi-column tree and lets
 * the user switch calculation types on or off for each zone. Entering forward builds the tree once
 * from the shared WizardIO storage, pairing zones by name and also recording each pair or single
 * zone in that storage. It then starts the zone nodes' background loading, which validating or
 * leaving the page stops. A right click ticks the menu items by majority over the selection, and a
 * click on an item applies one on/off value to the whole selection. Clicking a column header
 * reorders the tree nodes through a three-step sort cycle.
 */
using System;
using System.Drawing;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Windows.Forms;
using System.Linq;
using EDSL.Controls.Tree;
using EDSL.Controls.Tree.NodeControls;
using DaylightAnalysis;
using DaylightAnalysis.Logging;
using DaylightAnalysisWizard.LogViewing;
using DaylightAnalysisWizard.WzdEventArgs;

namespace DaylightAnalysisWizard.WizardControls
{
    /// <summary>
    /// Hosts the tvInputs tree. Each node is a zoneCalcNode whose Settings object holds the
    /// per-zone calculation switches and values that the columns display.
    /// </summary>
    public class ctrlCalculationSettings : ctrlBase
    {
        /// <summary>
        /// Shared wizard storage. refreshTreeView adds each pair and single zone to it, and isValid
        /// reads the pairs back.
        /// </summary>
        private WizardIO storage = WizardIO.get();
        private UserSettings settings = UserSettings.get();
        /// <summary>
        /// Model behind tvInputs. It is null until the first build and is set back to null when
        /// neither T3D is loaded, which makes the next refreshTreeView rebuild from scratch instead
        /// of only refreshing settings.
        /// </summary>
        private EDSL.Controls.Tree.TreeModel treeModelField;
        /// <summary>
        /// Node order captured on the first column click after a rebuild and used by the third step
        /// of the sort cycle to restore it. It is cleared whenever the tree is rebuilt.
        /// </summary>
        private List<zoneCalcNode> defaultOrder;

        private System.ComponentModel.IContainer components;
        private EDSL.Controls.Tree.TreeColumn tcName;
        private EDSL.Controls.Tree.TreeColumn tcFloorRef;
        private EDSL.Controls.Tree.TreeColumn tcBuildRef;
        private EDSL.Controls.Tree.TreeColumn tcRoomUse;
        private EDSL.Controls.Tree.TreeColumn tcDFWorkPlaneH;
        private EDSL.Controls.Tree.TreeColumn tcDFGridSize;
        private EDSL.Controls.Tree.TreeColumn tcDDWorkPlaneH;
        private EDSL.Controls.Tree.TreeColumn tcDDGridSize;
        private EDSL.Controls.Tree.TreeColumn tcFloorArea;
        private EDSL.Controls.Tree.TreeColumn tcEFZWPH;
        private EDSL.Controls.Tree.TreeColumn tcEFZGridSize;
        private EDSL.Controls.Tree.TreeColumn tvboolVSC;
        private EDSL.Controls.Tree.NodeControls.NodeTextBox nodeName;
        private EDSL.Controls.Tree.NodeControls.NodeTextBox nodeFloorArea;
        private EDSL.Controls.Tree.NodeControls.NodeTextBox nodeFloorRef;
        private EDSL.Controls.Tree.NodeControls.NodeTextBox nodeBuildingName;
        private EDSL.Controls.Tree.NodeControls.NodeTextBox nodeRoomUse;
        private EDSL.Controls.Tree.NodeControls.NodeTextBox nodeDFWPH;
        private EDSL.Controls.Tree.NodeControls.NodeTextBox nodeDFGS;
        private EDSL.Controls.Tree.NodeControls.NodeTextBox nodeDFAM;
        private EDSL.Controls.Tree.NodeControls.NodeTextBox nodeDDWPH;
        private EDSL.Controls.Tree.NodeControls.NodeTextBox nodeDDGS;
        private EDSL.Controls.Tree.NodeControls.NodeTextBox nodeDDAM;
        private EDSL.Controls.Tree.NodeControls.NodeTextBox nodeEFZWPH;
        private EDSL.Controls.Tree.NodeControls.NodeTextBox nodeEFZGS;
        private EDSL.Controls.Tree.NodeControls.NodeTextBox nodeEFZAM;
        private EDSL.Controls.Tree.NodeControls.NodeTextBox nodeVSCONOFF;
        private EDSL.Controls.Tree.NodeControls.NodeTextBox nodePOONOFF;
        private EDSL.Controls.Tree.NodeControls.NodeIcon nodeIconOverride;
        private EDSL.Controls.Tree.NodeControls.NodeTextBox nodeAPSHONOFF;
        private EDSL.Controls.Tree.TreeColumn tcDFAM;
        private EDSL.Controls.Tree.TreeColumn tcDDAM;
        private EDSL.Controls.Tree.TreeColumn tcEFZAM;
        private EDSL.Controls.Tree.TreeViewAdv tvInputs;
        private EDSL.Controls.Tree.TreeColumn tcboolAPSH;
        private EDSL.Controls.Tree.TreeColumn tcboolPO;
        private System.Windows.Forms.ContextMenuStrip menRightClick;
        private System.Windows.Forms.ToolStripMenuItem daylightFactorToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem setDFWPHToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem setDFGSToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem setDFAMWToolStripMenuItem;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
        private System.Windows.Forms.ToolStripMenuItem daylightDistributionToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem setDDWPHToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem setDDGSToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem setDDAMToolStripMenuItem;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator2;
        private System.Windows.Forms.ToolStripMenuItem eFZToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem setEFZWPHToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem setEFZGSToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem setEFZAMToolStripMenuItem;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator3;
        private System.Windows.Forms.ToolStripMenuItem vSCToolStripMenuItem;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator4;
        private System.Windows.Forms.ToolStripMenuItem permanentOvershadowingToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem annualProbableSunlightHoursToolStripMenuItem;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator5;

        public ctrlCalculationSettings()
        {
            this.InitializeComponent();
            // Right clicks on the tree open the calculation menu, but only when at least one node
            // is selected.
            this.tvInputs.MouseClick += tvRightClickEventHandler;
            this.tvInputs.ColumnClicked += colReorder;
            // PropertyLoaded is a static event on zoneCalcNode, so this handler hears loads from
            // every node, not just one.
            zoneCalcNode.PropertyLoaded += zoneNodePropertyLoadedEventHandler;
        }

        private void zoneNodePropertyLoadedEventHandler()
        {
            // Only repaints, so values filled in by the background load appear; no nodes are added
            // or re-read here.
            this.tvInputs.Invalidate();
        }

        /// <summary>
        /// Called on arriving from the previous page. Unlike EnterBackward, it rebuilds or
        /// refreshes the tree before restarting background loading, and it raises no button change
        /// request.
        /// </summary>
        public override void EnterForward()
        {
            refreshTreeView();
            zoneCalcNode.start_async_load_if_required();
        }

        /// <summary>
        /// Refuses to leave the page when no weather year is set and any zone has APSH switched on.
        /// The first check scans the stored zone pairs; the second scans the tree nodes, which also
        /// covers single zones that never become pairs. Only when both checks pass does it stop the
        /// background load and return true.
        /// </summary>
        public override bool isValid()
        {
            if (storage.WeatherYear == null)
            {
                foreach (ZonePair pair in storage.ZonePairs)
                {
                    if (pair.Settings.APSHON)
                    {
                        MessageBox.Show("APSH Calculations require weather data; please go back and select some, before continuing.", "No Weather Set", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Hand);
                        return false; // scream if no weather data but APSH has been selected
                    }
                }
            }
            // treeModelField can be null when no T3D is loaded, hence the guard before scanning
            // the nodes.
            if (storage.WeatherYear == null && treeModelField != null)
            {
                foreach (Node node in treeModelField.Nodes)
                {
                    // The as-cast skips any node that is not a zoneCalcNode.
                    zoneCalcNode z = node as zoneCalcNode;
                    if (z != null && z.Settings.APSHON)
                    {
                        MessageBox.Show("APSH Calculations require weather data; please go back and select some, before continuing.", "No Weather Set", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Hand);
                        return false; // scream if no weather data but APSH has been selected
                    }
                }
            }
            // Background loading is stopped only on success, so a failed check leaves it running
            // while the user stays on the page.
            zoneCalcNode.killAsyncLoading();
            return true;
        }
        /// <summary>
        /// Returning from a later page re-enables both Back and Next and restarts background
        /// loading; the tree is not refreshed on this path.
        /// </summary>
        public override void EnterBackward()
        {
            // no checks yet
            RaiseButtonChangeRequest(this, new ButtonChangeRequestEventArgs(EDSL.Controls.Wizard.WizardForm.TWizardsButtons.mbBack | EDSL.Controls.Wizard.WizardForm.TWizardsButtons.mbNext));
            zoneCalcNode.start_async_load_if_required();
        }

        /// <summary>
        /// Stops background loading whenever the page is left, and never vetoes leaving.
        /// </summary>
        public override bool LeavingPanel()
        {
            zoneCalcNode.killAsyncLoading();
            return true;
        }

        public void refreshTreeView() // called on entering forward, or new T3D imported
        {
            Console.WriteLine("refresh tree view");
            // With neither model loaded, the tree model is dropped, so the next call made while a
            // model is loaded takes the full build path.
            if (storage.ExistingT3D == null && storage.ProposedT3D == null)
            {
                this.treeModelField = null;
                return;
            }

            // call made if new import on subsequent visit to this form
            if (treeModelField == null)
            {
                treeModelField = new EDSL.Controls.Tree.TreeModel();
                // A new tree makes any saved sort-restore order obsolete, so it is cleared here
                // and recaptured on the next column click.
                this.defaultOrder = null;
                this.tvInputs.Model = treeModelField;
                if (storage.ExistingT3D != null)
                {
                    // First pass: each used existing zone becomes a pair when a used proposed zone
                    // has the same name; otherwise it becomes a single existing zone.
                    foreach (Zone exist_zone in storage.ExistingT3D.Zones.Values)
                    {
                        if (exist_zone.IsUsed)
                        {
                            Zone proposed_zone = null;
                            if (storage.ProposedT3D != null)
                            {
                                proposed_zone = storage.ProposedT3D.getZone(exist_zone.Name);
                            }
                            if (proposed_zone != null && proposed_zone.IsUsed)
                            {
                                try
                                {
                                    // ZonePair throws ZoneAreaMismatchException when the floor
                                    // areas differ. The pair is constructed before anything is
                                    // stored, so a failure leaves both storage and tree unchanged.
                                    ZonePair z = new ZonePair(exist_zone, proposed_zone);
                                    zoneCalcNode c = new zoneCalcNode(z);
                                    this.storage.addZonePair(z);
                                    this.treeModelField.Nodes.Add(c);
                                }
                                catch (ZoneAreaMismatchException)
                                {
                                    // A mismatched zone then appears in neither form. It is not
                                    // added as a single here, and the second pass skips the
                                    // proposed zone because a used existing zone with its name
                                    // exists.
                                    MsgLog.getLog().addEntry(new Entry(Stage.ImportingT3Ds, EntryType.Warning, "Existing zone has a different floor area to proposed zone, so could not be imported.", exist_zone.Name));
                                }
                            }
                            else   // no matching proposed zone, so just add existing zone
                            {
                                 ZoneSingle z = new ZoneSingle(exist_zone, T3DType.Existing);
                                 this.storage.ZoneSingles.Add(z);
                                 this.treeModelField.Nodes.Add(new zoneCalcNode(z));
                            }
                        }
                    }
                }

                // Second pass: adds only proposed zones that have no used existing namesake, so a
                // name already matched in the first pass is not added again.
                if (storage.ProposedT3D != null)
                {
                    foreach (Zone prop_zone in storage.ProposedT3D.Zones.Values)
                    {
                        if (prop_zone.IsUsed) // same check made in zone parser, but be safe
                        {
                            Zone exist_zone = null;
                            if (storage.ExistingT3D != null)
                            {
                                exist_zone = storage.ExistingT3D.getZone(prop_zone.Name);
                            }
                            if (exist_zone == null || !exist_zone.IsUsed)//only add the proposed zone node if no matching existing - otherwise it's already added
                            {
                                ZoneSingle z = new ZoneSingle(prop_zone, T3DType.Proposed);
                                storage.ZoneSingles.Add(z);
                                treeModelField.Nodes.Add(new zoneCalcNode(z));
                            }
                        }
                    }
                }

                // Any log entry for the import stage, including warnings such as the area
                // mismatches above, opens a modal log viewer centred on its parent.
                if (MsgLog.getLog().EntryCount(Stage.ImportingT3Ds) > 0) // something went wrong, or there are warnings - so tell the user
                {
                    new LogViewer(MsgLog.getLog(), Stage.ImportingT3Ds) { StartPosition = FormStartPosition.CenterParent }.ShowDialog();
                }
            }
            else
            {
                // if this is the second - or subsequent - time here, after re-importing T3Ds, we need to refresh the calc settings from file where they could be
                foreach (Node node in treeModelField.Nodes)
                {
                    if (node is zoneCalcNode)
                    {
                        zoneCalcNode z = (zoneCalcNode)node;
                        // The node list is kept as built on the first visit. Each zoneCalcNode
                        // re-derives its Settings through autoDaylightSettings, and nodes of any
                        // other type are skipped.
                        z.Settings.autoDaylightSettings(z.ZoneForAutoSettings, true);
                    }
                }
            }
        }

        private void tvRightClickEventHandler(object sender, MouseEventArgs e)
        {
            // Only the right button opens the menu; other clicks are left to the tree's normal
            // selection handling.
            if (e.Button != System.Windows.Forms.MouseButtons.Right)
            {
                return;
            }
            if (tvInputs.SelectedNodes.Count == 0)
            {
                return;
            }

            // Ticks are recomputed from the current selection just before the menu is shown at the
            // cursor position.
            refreshContextMenu();
            menRightClick.Show(System.Windows.Forms.Cursor.Position);
        }


        /// <summary>
        /// Ticks each calculation item when at least half of the selected nodes have that
        /// calculation on. With 3 selected and 2 on, 2 &gt;= 1.5 ticks the item; with only 1 on, 1
        /// &lt; 1.5 clears it. With 4 selected and 2 on, the tie ticks it. Selected nodes whose Tag
        /// is not a zoneCalcNode count in the total but never as on.
        /// </summary>
        private void refreshContextMenu()
        {
            ReadOnlyCollection<TreeNodeAdv> selected = tvInputs.SelectedNodes;
            int sumef = 0; // sum of efz states
            int sumdf = 0;
            int sumdd = 0;
            int sumvsc = 0;
            int sumpo = 0;
            int sumep = 0;
            // Counts, for each calculation, how many selected zones have it switched on.
            foreach (TreeNodeAdv node in selected)
            {
                if (node.Tag is zoneCalcNode)
                {
                    zoneCalcNode pair = (zoneCalcNode)node.Tag;
                    if (pair.Settings.DFON)
                    {
                        sumdf = sumdf + 1;
                    }
                    if (pair.Settings.DDON)
                    {
                        sumdd = sumdd + 1;
                    }
                    if (pair.Settings.EFZON)
                    {
                        sumef = sumef + 1;
                    }
                    if (pair.Settings.POON)
                    {
                        sumpo = sumpo + 1;
                    }
                    if (pair.Settings.APSHON)
                    {
                        sumep = sumep + 1;
                    }
                    if (pair.Settings.VSCON)
                    {
                        sumvsc = sumvsc + 1;
                    }
                }
            }
            // set the menu
            // if this is passed the middle - set that to true
            if (sumdf >= (selected.Count / 2.0))
            {
                this.daylightFactorToolStripMenuItem.Checked = true;
            }
            else
            {
                this.daylightFactorToolStripMenuItem.Checked = false;

            }
            if (sumdd >= (selected.Count / 2.0))
            {
                this.daylightDistributionToolStripMenuItem.Checked = true;
            }
            else
            {
                this.daylightDistributionToolStripMenuItem.Checked = false;

            }
            if (sumef >= (selected.Count / 2.0))
            {
                this.eFZToolStripMenuItem.Checked = true;
            }
            else
            {
                this.eFZToolStripMenuItem.Checked = false;

            }
            if (sumpo >= (selected.Count / 2.0))
            {
                this.permanentOvershadowingToolStripMenuItem.Checked = true;
            }
            else
            {
                this.permanentOvershadowingToolStripMenuItem.Checked = false;

            }
            if (sumep >= (selected.Count / 2.0))
            {
                this.annualProbableSunlightHoursToolStripMenuItem.Checked = true;
            }
            else
            {
                this.annualProbableSunlightHoursToolStripMenuItem.Checked = false;
            }
            if (sumvsc >= (selected.Count / 2.0))
            {
                this.vSCToolStripMenuItem.Checked = true;
            }
            else
            {
                this.vSCToolStripMenuItem.Checked = false;
            }


        }

        /// <summary>
        /// Each menu handler passes its own item, whose tick decides on or off, together with its
        /// calculation type to turnCalc_On_off.
        /// </summary>
        private void annualProbableSunlightHours_btnOnOff(object sender, EventArgs e)
        {
            turnCalc_On_off((ToolStripMenuItem)sender, CalculationTypes.AnnualProbableSunlightHours);
        }

        private void daylightFactor_btnOnOff(object sender, EventArgs e)
        {
            turnCalc_On_off((ToolStripMenuItem)sender, CalculationTypes.DaylightFactor);
        }

        private void daylightDistribution_btnOnOff(object sender, EventArgs e)
        {
            turnCalc_On_off((ToolStripMenuItem)sender, CalculationTypes.DaylightDistribution);
        }

        private void eFZ_btnOnOff(object sender, EventArgs e)
        {
            turnCalc_On_off((ToolStripMenuItem)sender, CalculationTypes.EquivalentFirstZone);
        }

        private void vSC_btnOnOff(object sender, EventArgs e)
        {
            turnCalc_On_off((ToolStripMenuItem)sender, CalculationTypes.VerticalSkyComponent);
        }

        private void permanentOvershadowing_btnOnOff(object sender, EventArgs e)
        {
            turnCalc_On_off((ToolStripMenuItem)sender, CalculationTypes.permanentOvershadowing);
        }

        /// <summary>
        /// Applies one on/off value for calcType to every selected zone. A ticked item (majority
        /// on, as set by refreshContextMenu) turns the calculation off for all of them, and an
        /// unticked item turns it on for all. The item's own tick is not changed here; it is
        /// recomputed on the next right click.
        /// </summary>
        private void turnCalc_On_off(ToolStripMenuItem menu_item, CalculationTypes calcType)
        {
            // selected 'zones'
            ReadOnlyCollection<TreeNodeAdv> selected = tvInputs.SelectedNodes;
            // An empty selection means there is nothing to change.
            if (selected.Count == 0)
            {
                return;
            }

            // get selected 'zones'
            List<zoneCalcNode> zones = new List<zoneCalcNode>();
            foreach (TreeNodeAdv node in selected)
            {
                // Direct cast: every selected node's Tag must be a zoneCalcNode, or this throws
                // InvalidCastException.
                zones.Add((zoneCalcNode)node.Tag);
            }


            // if the menu item is unchecked, we turn on the calcs, otherwise we turn them off
            bool turn_on_calc = false;
            // if menu_item is checked, it needs turning off
            if (menu_item.Checked)
            {
                turn_on_calc = false;
            }
            // if meni_item is unchecked, it needs turning on
            else if (!menu_item.Checked)
            {
                // zones holds one entry per selected node and the selection is non-empty at this
                // point, so this loop always ends with true.
                foreach (zoneCalcNode zone in zones)
                {
                    turn_on_calc = true;
                }
            }

            // loop through selected nodes and set calcs on or off
            foreach (zoneCalcNode zone in zones)
            {
                switch (calcType)
                {
                    case CalculationTypes.AnnualProbableSunlightHours:
                        zone.Settings.APSHON = turn_on_calc;
                        break;
                    case CalculationTypes.DaylightDistribution:
                        zone.Settings.DDON = turn_on_calc;
                        break;
                    case CalculationTypes.DaylightFactor:
                        zone.Settings.DFON = turn_on_calc;
                        break;
                    case CalculationTypes.EquivalentFirstZone:
                        zone.Settings.EFZON = turn_on_calc;
                        break;
                    case CalculationTypes.permanentOvershadowing:
                        zone.Settings.POON = turn_on_calc;
                        break;
                    case CalculationTypes.VerticalSkyComponent:
                        zone.Settings.VSCON = turn_on_calc;
                        break;
                    // Any other CalculationTypes value leaves every zone unchanged.
                    default:
                        break;
                }
            }
            // Repaints so the bound on/off columns show the new flags.
            this.tvInputs.Invalidate();
        }

        #region sorting boilerplate
        /// <summary>
        /// Each click on a known header reorders all top-level nodes by that column and advances
        /// that column's SortOrder. From None it sorts descending and stores Ascending; from
        /// Ascending it sorts ascending and stores Descending; from Descending it restores the
        /// saved default order and stores None. So three clicks give descending, ascending, then
        /// original order. The SortOrder values of other columns are left unchanged.
        /// </summary>
        private void colReorder(object sender, TreeColumnEventArgs e)
        {
            IOrderedEnumerable<zoneCalcNode> o = null;
            // prepare stuff
            IComparer<string> naturalStringComparer = new EDSL.Controls.Tree.NaturalStringComparer();
            // Text columns use natural string ordering; the numeric columns pass their string
            // values to DecimalComparer instead.
            IComparer<string> decimalComp = new DecimalComparer();
            List<zoneCalcNode> pairs = new List<zoneCalcNode>();
            // Copy of the current node order that the sorts start from; only the restore case
            // reads defaultOrder instead.
            foreach (EDSL.Controls.Tree.Node n in treeModelField.Nodes)
            {
                pairs.Add((zoneCalcNode)n);
            }
            // The default order is captured the first time any column is clicked and then kept
            // until the tree is rebuilt. Later "default" restores use this list, ordered by Index,
            // rather than the current tree.
            if (this.defaultOrder == null)
            {
                defaultOrder = new List<zoneCalcNode>();
                for (int i = 0; i < treeModelField.Nodes.Count; i++)
                {
                    defaultOrder.Add((zoneCalcNode)treeModelField.Nodes.ElementAt(i));
                }
            }
            // end preparation

            if (e.Column.Header == "Zone Name")
            {
                switch (e.Column.SortOrder)
                {
                    case SortOrder.Ascending:
                        o = pairs.OrderBy(x => x.Name, naturalStringComparer);
                        break;
                    case SortOrder.Descending:
                        o = defaultOrder.OrderBy(x => x.Index);
                        break;
                    case SortOrder.None:
                        o = pairs.OrderByDescending(x => x.Name, naturalStringComparer);
                        break;
                }
            }
            else if (e.Column.Header == "Floor Area")
            {
                switch (e.Column.SortOrder)
                {
                    case SortOrder.Ascending:
                        o = pairs.OrderBy(x => x.FloorArea, decimalComp);
                        break;
                    case SortOrder.Descending:
                        o = defaultOrder.OrderBy(x => x.Index);
                        break;
                    case SortOrder.None:
                        o = pairs.OrderByDescending(x => x.FloorArea, decimalComp);
                        break;
                }
            }
            else if (e.Column.Header == "Floor Ref")
            {
                switch (e.Column.SortOrder)
                {
                    case SortOrder.Ascending:
                        o = pairs.OrderBy(x => x.FloorRef, naturalStringComparer);
                        break;
                    case SortOrder.Descending:
                        o = defaultOrder.OrderBy(x => x.Index);
                        break;
                    case SortOrder.None:
                        o = pairs.OrderByDescending(x => x.FloorRef, naturalStringComparer);
                        break;
                }

            }
            else if (e.Column.Header == "Building")
            {
                switch (e.Column.SortOrder)
                {
                    case SortOrder.Ascending:
                        o = pairs.OrderBy(x => x.BuildingRef, naturalStringComparer);
                        break;
                    case SortOrder.Descending:
                        o = defaultOrder.OrderBy(x => x.Index);
                        break;
                    case SortOrder.None:
                        o = pairs.OrderByDescending(x => x.BuildingRef, naturalStringComparer);
                        break;
                }
            }
            else if (e.Column.Header == "Room Use")
            {
                switch (e.Column.SortOrder)
                {
                    case SortOrder.Ascending:
                        o = pairs.OrderBy(x => x.RoomUse, naturalStringComparer);
                        break;
                    case SortOrder.Descending:
                        o = defaultOrder.OrderBy(x => x.Index);
                        break;
                    case SortOrder.None:
                        o = pairs.OrderByDescending(x => x.RoomUse, naturalStringComparer);
                        break;
                }

            }
            else if (e.Column.Header == "DF WPH")
            {
                switch (e.Column.SortOrder)
                {
                    case SortOrder.Ascending:
                        o = pairs.OrderBy(x => x.DFWPH, decimalComp);
                        break;
                    case SortOrder.Descending:
                        o = defaultOrder.OrderBy(x => x.Index);
                        break;
                    case SortOrder.None:
                        o = pairs.OrderByDescending(x => x.DFWPH, decimalComp);
                        break;
                }
            }
            else if (e.Column.Header == "DF GS")
            {
                switch (e.Column.SortOrder)
                {
                    case SortOrder.Ascending:
                        o = pairs.OrderBy(x => x.DFGS, decimalComp);
                        break;
                    case SortOrder.Descending:
                        o = defaultOrder.OrderBy(x => x.Index);
                        break;
                    case SortOrder.None:
                        o = pairs.OrderByDescending(x => x.DFGS, decimalComp);
                        break;
                }
            }
            else if (e.Column.Header == "DF AM")
            {
                switch (e.Column.SortOrder)
                {
                    case SortOrder.Ascending:
                        o = pairs.OrderBy(x => x.DFAM, decimalComp);
                        break;
                    case SortOrder.Descending:
                        o = defaultOrder.OrderBy(x => x.Index);
                        break;
                    case SortOrder.None:
                        o = pairs.OrderByDescending(x => x.DFAM, decimalComp);
                        break;
                }
            }
            else if (e.Column.Header == "DD WPH")
            {
                switch (e.Column.SortOrder)
                {
                    case SortOrder.Ascending:
                        o = pairs.OrderBy(x => x.DDWPH, decimalComp);
                        break;
                    case SortOrder.Descending:
                        o = defaultOrder.OrderBy(x => x.Index);
                        break;
                    case SortOrder.None:
                        o = pairs.OrderByDescending(x => x.DDWPH, decimalComp);
                        break;
                }
            }
            else if (e.Column.Header == "DD GS")
            {
                switch (e.Column.SortOrder)
                {
                    case SortOrder.Ascending:
                        o = pairs.OrderBy(x => x.DDGS, decimalComp);
                        break;
                    case SortOrder.Descending:
                        o = defaultOrder.OrderBy(x => x.Index);
                        break;
                    case SortOrder.None:
                        o = pairs.OrderByDescending(x => x.DDGS, decimalComp);
                        break;
                }
            }
            else if (e.Column.Header == "DD AM")
            {
                switch (e.Column.SortOrder)
                {
                    case SortOrder.Ascending:
                        o = pairs.OrderBy(x => x.DDAM, decimalComp);
                        break;
                    case SortOrder.Descending:
                        o = defaultOrder.OrderBy(x => x.Index);
                        break;
                    case SortOrder.None:
                        o = pairs.OrderByDescending(x => x.DDAM, decimalComp);
                        break;
                }
            }
            else if (e.Column.Header == "EFZ WPH")
            {
                switch (e.Column.SortOrder)
                {
                    case SortOrder.Ascending:
                        o = pairs.OrderBy(x => x.EFZWPH, decimalComp);
                        break;
                    case SortOrder.Descending:
                        o = defaultOrder.OrderBy(x => x.Index);
                        break;
                    case SortOrder.None:
                        o = pairs.OrderByDescending(x => x.EFZWPH, decimalComp);
                        break;
                }
            }
            else if (e.Column.Header == "EFZ GS")
            {
                switch (e.Column.SortOrder)
                {
                    case SortOrder.Ascending:
                        o = pairs.OrderBy(x => x.EFZGS, decimalComp);
                        break;
                    case SortOrder.Descending:
                        o = defaultOrder.OrderBy(x => x.Index);
                        break;
                    case SortOrder.None:
                        o = pairs.OrderByDescending(x => x.EFZGS, decimalComp);
                        break;
                }
            }
            else if (e.Column.Header == "EFZ AM")
            {
                switch (e.Column.SortOrder)
                {
                    case SortOrder.Ascending:
                        o = pairs.OrderBy(x => x.EFZAM, decimalComp);
                        break;
                    case SortOrder.Descending:
                        o = defaultOrder.OrderBy(x => x.Index);
                        break;
                    case SortOrder.None:
                        o = pairs.OrderByDescending(x => x.EFZAM, decimalComp);
                        break;
                }
            }
            else if (e.Column.Header == "VSC")
            {
                switch (e.Column.SortOrder)
                {
                    case SortOrder.Ascending:
                        // The three on/off columns are sorted by their displayed text with the
                        // natural string comparer.
                        o = pairs.OrderBy(x => x.VSCONOFF, naturalStringComparer);
                        break;
                    case SortOrder.Descending:
                        o = defaultOrder.OrderBy(x => x.Index);
                        break;
                    case SortOrder.None:
                        o = pairs.OrderByDescending(x => x.VSCONOFF, naturalStringComparer);
                        break;
                }
            }
            else if (e.Column.Header == "PO")
            {
                switch (e.Column.SortOrder)
                {
                    case SortOrder.Ascending:
                        o = pairs.OrderBy(x => x.POONOFF, naturalStringComparer);
                        break;
                    case SortOrder.Descending:
                        o = defaultOrder.OrderBy(x => x.Index);
                        break;
                    case SortOrder.None:
                        o = pairs.OrderByDescending(x => x.POONOFF, naturalStringComparer);
                        break;
                }
            }
            else if (e.Column.Header == "APSH")
            {
                switch (e.Column.SortOrder)
                {
                    case SortOrder.Ascending:
                        o = pairs.OrderBy(x => x.APSHONOFF, naturalStringComparer);
                        break;
                    case SortOrder.Descending:
                        o = defaultOrder.OrderBy(x => x.Index);
                        break;
                    case SortOrder.None:
                        o = pairs.OrderByDescending(x => x.APSHONOFF, naturalStringComparer);
                        break;
                }
            }
            // ok, put things back the way they belong
            // first, remove the nodes
            if (o != null)
            {
                // Removing at index 0 until the collection is empty detaches every node before
                // they are re-added in sorted order.
                while (treeModelField.Nodes.Count > 0)
                {
                    treeModelField.Nodes.RemoveAt(0);
                }
                // now add again, but in the correct order
                foreach (Node p in o)
                {
                    treeModelField.Nodes.Remove(p);
                    treeModelField.Nodes.Add(p);
                }
                // change sorting value
                switch (e.Column.SortOrder)
                {
                    case SortOrder.None:
                        e.Column.SortOrder = SortOrder.Ascending;
                        break;
                    case SortOrder.Ascending:
                        e.Column.SortOrder = SortOrder.Descending;
                        break;
                    case SortOrder.Descending:
                        e.Column.SortOrder = SortOrder.None;
                        break;
                }
                // Update repaints any invalidated part of the tree immediately rather than waiting
                // for the next paint cycle.
                this.tvInputs.Update();
            }
        }
        #endregion

        /// <summary>
        /// Disposes the component container, which owns the context menu that was created with it.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds the tree, its columns, the bound node controls and the context menu. Column
        /// Header strings are the keys that colReorder matches, and each node control's
        /// DataPropertyName names the zoneCalcNode property shown in its column. Multi selection
        /// lets one menu click act on several zones. Name, floor area, floor ref, building, room
        /// use, VSC and PO cells have editing disabled. The menu items start ticked, but
        /// refreshContextMenu sets their ticks before every show. The Set items are hidden and have
        /// no Click handlers.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.tvInputs = new EDSL.Controls.Tree.TreeViewAdv();
            this.tcName = new EDSL.Controls.Tree.TreeColumn();
            this.tcFloorArea = new EDSL.Controls.Tree.TreeColumn();
            this.tcFloorRef = new EDSL.Controls.Tree.TreeColumn();
            this.tcBuildRef = new EDSL.Controls.Tree.TreeColumn();
            this.tcRoomUse = new EDSL.Controls.Tree.TreeColumn();
            this.tcDFWorkPlaneH = new EDSL.Controls.Tree.TreeColumn();
            this.tcDFGridSize = new EDSL.Controls.Tree.TreeColumn();
            this.tcDFAM = new EDSL.Controls.Tree.TreeColumn();
            this.tcDDWorkPlaneH = new EDSL.Controls.Tree.TreeColumn();
            this.tcDDGridSize = new EDSL.Controls.Tree.TreeColumn();
            this.tcDDAM = new EDSL.Controls.Tree.TreeColumn();
            this.tcEFZWPH = new EDSL.Controls.Tree.TreeColumn();
            this.tcEFZGridSize = new EDSL.Controls.Tree.TreeColumn();
            this.tcEFZAM = new EDSL.Controls.Tree.TreeColumn();
            this.tvboolVSC = new EDSL.Controls.Tree.TreeColumn();
            this.tcboolPO = new EDSL.Controls.Tree.TreeColumn();
            this.tcboolAPSH = new EDSL.Controls.Tree.TreeColumn();
            this.nodeIconOverride = new EDSL.Controls.Tree.NodeControls.NodeIcon();
            this.nodeName = new EDSL.Controls.Tree.NodeControls.NodeTextBox();
            this.nodeFloorArea = new EDSL.Controls.Tree.NodeControls.NodeTextBox();
            this.nodeFloorRef = new EDSL.Controls.Tree.NodeControls.NodeTextBox();
            this.nodeBuildingName = new EDSL.Controls.Tree.NodeControls.NodeTextBox();
            this.nodeRoomUse = new EDSL.Controls.Tree.NodeControls.NodeTextBox();
            this.nodeDFWPH = new EDSL.Controls.Tree.NodeControls.NodeTextBox();
            this.nodeDFGS = new EDSL.Controls.Tree.NodeControls.NodeTextBox();
            this.nodeDFAM = new EDSL.Controls.Tree.NodeControls.NodeTextBox();
            this.nodeDDWPH = new EDSL.Controls.Tree.NodeControls.NodeTextBox();
            this.nodeDDGS = new EDSL.Controls.Tree.NodeControls.NodeTextBox();
            this.nodeDDAM = new EDSL.Controls.Tree.NodeControls.NodeTextBox();
            this.nodeEFZWPH = new EDSL.Controls.Tree.NodeControls.NodeTextBox();
            this.nodeEFZGS = new EDSL.Controls.Tree.NodeControls.NodeTextBox();
            this.nodeEFZAM = new EDSL.Controls.Tree.NodeControls.NodeTextBox();
            this.nodeVSCONOFF = new EDSL.Controls.Tree.NodeControls.NodeTextBox();
            this.nodePOONOFF = new EDSL.Controls.Tree.NodeControls.NodeTextBox();
            this.nodeAPSHONOFF = new EDSL.Controls.Tree.NodeControls.NodeTextBox();
            this.menRightClick = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.annualProbableSunlightHoursToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator5 = new System.Windows.Forms.ToolStripSeparator();
            this.daylightFactorToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.setDFWPHToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.setDFGSToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.setDFAMWToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.daylightDistributionToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.setDDWPHToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.setDDGSToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.setDDAMToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.eFZToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.setEFZWPHToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.setEFZGSToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.setEFZAMToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator3 = new System.Windows.Forms.ToolStripSeparator();
            this.vSCToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator4 = new System.Windows.Forms.ToolStripSeparator();
            this.permanentOvershadowingToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.menRightClick.SuspendLayout();
            this.SuspendLayout();
            // 
            // tvInputs
            // 
            this.tvInputs.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.tvInputs.BackColor = System.Drawing.SystemColors.Window;
            this.tvInputs.Columns.Add(this.tcName);
            this.tvInputs.Columns.Add(this.tcFloorArea);
            this.tvInputs.Columns.Add(this.tcFloorRef);
            this.tvInputs.Columns.Add(this.tcBuildRef);
            this.tvInputs.Columns.Add(this.tcRoomUse);
            this.tvInputs.Columns.Add(this.tcDFWorkPlaneH);
            this.tvInputs.Columns.Add(this.tcDFGridSize);
            this.tvInputs.Columns.Add(this.tcDFAM);
            this.tvInputs.Columns.Add(this.tcDDWorkPlaneH);
            this.tvInputs.Columns.Add(this.tcDDGridSize);
            this.tvInputs.Columns.Add(this.tcDDAM);
            this.tvInputs.Columns.Add(this.tcEFZWPH);
            this.tvInputs.Columns.Add(this.tcEFZGridSize);
            this.tvInputs.Columns.Add(this.tcEFZAM);
            this.tvInputs.Columns.Add(this.tvboolVSC);
            this.tvInputs.Columns.Add(this.tcboolPO);
            this.tvInputs.Columns.Add(this.tcboolAPSH);
            this.tvInputs.DefaultToolTipProvider = null;
            this.tvInputs.DragDropMarkColor = System.Drawing.Color.Black;
            this.tvInputs.FullRowSelect = true;
            this.tvInputs.LineColor = System.Drawing.SystemColors.ControlDark;
            this.tvInputs.Location = new System.Drawing.Point(3, -1);
            this.tvInputs.Model = null;
            this.tvInputs.Name = "tvInputs";
            this.tvInputs.NodeControls.Add(this.nodeIconOverride);
            this.tvInputs.NodeControls.Add(this.nodeName);
            this.tvInputs.NodeControls.Add(this.nodeFloorArea);
            this.tvInputs.NodeControls.Add(this.nodeFloorRef);
            this.tvInputs.NodeControls.Add(this.nodeBuildingName);
            this.tvInputs.NodeControls.Add(this.nodeRoomUse);
            this.tvInputs.NodeControls.Add(this.nodeDFWPH);
            this.tvInputs.NodeControls.Add(this.nodeDFGS);
            this.tvInputs.NodeControls.Add(this.nodeDFAM);
            this.tvInputs.NodeControls.Add(this.nodeDDWPH);
            this.tvInputs.NodeControls.Add(this.nodeDDGS);
            this.tvInputs.NodeControls.Add(this.nodeDDAM);
            this.tvInputs.NodeControls.Add(this.nodeEFZWPH);
            this.tvInputs.NodeControls.Add(this.nodeEFZGS);
            this.tvInputs.NodeControls.Add(this.nodeEFZAM);
            this.tvInputs.NodeControls.Add(this.nodeVSCONOFF);
            this.tvInputs.NodeControls.Add(this.nodePOONOFF);
            this.tvInputs.NodeControls.Add(this.nodeAPSHONOFF);
            this.tvInputs.SelectedNode = null;
            this.tvInputs.SelectionMode = EDSL.Controls.Tree.TreeSelectionMode.Multi;
            this.tvInputs.ShowNodeToolTips = true;
            this.tvInputs.Size = new System.Drawing.Size(701, 440);
            this.tvInputs.TabIndex = 1;
            this.tvInputs.Text = "tvZoneSettings";
            this.tvInputs.UseColumns = true;
            // 
            // tcName
            // 
            this.tcName.Header = "Zone Name";
            this.tcName.Sortable = true;
            this.tcName.SortOrder = System.Windows.Forms.SortOrder.None;
            this.tcName.TooltipText = "Zone Name";
            this.tcName.Width = 120;
            // 
            // tcFloorArea
            // 
            this.tcFloorArea.Header = "Floor Area";
            this.tcFloorArea.Sortable = true;
            this.tcFloorArea.SortOrder = System.Windows.Forms.SortOrder.None;
            this.tcFloorArea.TooltipText = "Floor Area (m2)";
            this.tcFloorArea.Width = 60;
            // 
            // tcFloorRef
            // 
            this.tcFloorRef.Header = "Floor Ref";
            this.tcFloorRef.Sortable = true;
            this.tcFloorRef.SortOrder = System.Windows.Forms.SortOrder.None;
            this.tcFloorRef.TooltipText = "Floor Reference";
            this.tcFloorRef.Width = 80;
            // 
            // tcBuildRef
            // 
            this.tcBuildRef.Header = "Building";
            this.tcBuildRef.Sortable = true;
            this.tcBuildRef.SortOrder = System.Windows.Forms.SortOrder.None;
            this.tcBuildRef.TooltipText = "Building Reference";
            this.tcBuildRef.Width = 80;
            // 
            // tcRoomUse
            // 
            this.tcRoomUse.Header = "Room Use";
            this.tcRoomUse.Sortable = true;
            this.tcRoomUse.SortOrder = System.Windows.Forms.SortOrder.None;
            this.tcRoomUse.TooltipText = "Room Use";
            this.tcRoomUse.Width = 80;
            // 
            // tcDFWorkPlaneH
            // 
            this.tcDFWorkPlaneH.Header = "DF WPH";
            this.tcDFWorkPlaneH.Sortable = true;
            this.tcDFWorkPlaneH.SortOrder = System.Windows.Forms.SortOrder.None;
            this.tcDFWorkPlaneH.TooltipText = "Daylight Factor Working Plane Height (m)";
            // 
            // tcDFGridSize
            // 
            this.tcDFGridSize.Header = "DF GS";
            this.tcDFGridSize.Sortable = true;
            this.tcDFGridSize.SortOrder = System.Windows.Forms.SortOrder.None;
            this.tcDFGridSize.TooltipText = "Daylight Factor Grid Size (m)";
            // 
            // tcDFAM
            // 
            this.tcDFAM.Header = "DF AM";
            this.tcDFAM.Sortable = true;
            this.tcDFAM.SortOrder = System.Windows.Forms.SortOrder.None;
            this.tcDFAM.TooltipText = "Daylight Factor Area Margin (m)";
            // 
            // tcDDWorkPlaneH
            // 
            this.tcDDWorkPlaneH.Header = "DD WPH";
            this.tcDDWorkPlaneH.Sortable = true;
            this.tcDDWorkPlaneH.SortOrder = System.Windows.Forms.SortOrder.None;
            this.tcDDWorkPlaneH.TooltipText = "Daylight Distribution Working Plane Height (m)";
            // 
            // tcDDGridSize
            // 
            this.tcDDGridSize.Header = "DD GS";
            this.tcDDGridSize.Sortable = true;
            this.tcDDGridSize.SortOrder = System.Windows.Forms.SortOrder.None;
            this.tcDDGridSize.TooltipText = "Daylight Distribution Grid Size (m)";
            // 
            // tcDDAM
            // 
            this.tcDDAM.Header = "DD AM";
            this.tcDDAM.Sortable = true;
            this.tcDDAM.SortOrder = System.Windows.Forms.SortOrder.None;
            this.tcDDAM.TooltipText = "Daylight Distribution Area Margin from Walls (m)";
            // 
            // tcEFZWPH
            // 
            this.tcEFZWPH.Header = "EFZ WPH";
            this.tcEFZWPH.Sortable = true;
            this.tcEFZWPH.SortOrder = System.Windows.Forms.SortOrder.None;
            this.tcEFZWPH.TooltipText = "Equivalent First Zone Working Plane Height (m)";
            this.tcEFZWPH.Width = 55;
            // 
            // tcEFZGridSize
            // 
            this.tcEFZGridSize.Header = "EFZ GS";
            this.tcEFZGridSize.Sortable = true;
            this.tcEFZGridSize.SortOrder = System.Windows.Forms.SortOrder.None;
            this.tcEFZGridSize.TooltipText = "Equivalent First Zone Grid Size (m)";
            // 
            // tcEFZAM
            // 
            this.tcEFZAM.Header = "EFZ AM";
            this.tcEFZAM.Sortable = true;
            this.tcEFZAM.SortOrder = System.Windows.Forms.SortOrder.None;
            this.tcEFZAM.TooltipText = "Equivalent First Zone Area Margin from Walls (m)";
            // 
            // tvboolVSC
            // 
            this.tvboolVSC.Header = "VSC";
            this.tvboolVSC.Sortable = true;
            this.tvboolVSC.SortOrder = System.Windows.Forms.SortOrder.None;
            this.tvboolVSC.TooltipText = "Perform Vertical Sky Component calculations?";
            this.tvboolVSC.Width = 40;
            // 
            // tcboolPO
            // 
            this.tcboolPO.Header = "PO";
            this.tcboolPO.Sortable = true;
            this.tcboolPO.SortOrder = System.Windows.Forms.SortOrder.None;
            this.tcboolPO.TooltipText = "Perform permanent Overshadowing Calculation?";
            this.tcboolPO.Width = 40;
            // 
            // tcboolAPSH
            // 
            this.tcboolAPSH.Header = "APSH";
            this.tcboolAPSH.Sortable = true;
            this.tcboolAPSH.SortOrder = System.Windows.Forms.SortOrder.None;
            this.tcboolAPSH.TooltipText = null;
            // 
            // nodeIconOverride
            // 
            this.nodeIconOverride.DataPropertyName = "OverrideIcon";
            this.nodeIconOverride.LeftMargin = 1;
            this.nodeIconOverride.ParentColumn = this.tcName;
            // 
            // nodeName
            // 
            this.nodeName.DataPropertyName = "Name";
            this.nodeName.EditEnabled = false;
            this.nodeName.IncrementalSearchEnabled = true;
            this.nodeName.LeftMargin = 3;
            this.nodeName.ParentColumn = this.tcName;
            this.nodeName.Trimming = System.Drawing.StringTrimming.EllipsisCharacter;
            // 
            // nodeFloorArea
            // 
            this.nodeFloorArea.DataPropertyName = "FloorArea";
            this.nodeFloorArea.EditEnabled = false;
            this.nodeFloorArea.IncrementalSearchEnabled = true;
            this.nodeFloorArea.LeftMargin = 3;
            this.nodeFloorArea.ParentColumn = this.tcFloorArea;
            this.nodeFloorArea.Trimming = System.Drawing.StringTrimming.EllipsisCharacter;
            // 
            // nodeFloorRef
            // 
            this.nodeFloorRef.DataPropertyName = "FloorRef";
            this.nodeFloorRef.EditEnabled = false;
            this.nodeFloorRef.IncrementalSearchEnabled = true;
            this.nodeFloorRef.LeftMargin = 3;
            this.nodeFloorRef.ParentColumn = this.tcFloorRef;
            this.nodeFloorRef.Trimming = System.Drawing.StringTrimming.EllipsisCharacter;
            // 
            // nodeBuildingName
            // 
            this.nodeBuildingName.DataPropertyName = "BuildingRef";
            this.nodeBuildingName.EditEnabled = false;
            this.nodeBuildingName.IncrementalSearchEnabled = true;
            this.nodeBuildingName.LeftMargin = 3;
            this.nodeBuildingName.ParentColumn = this.tcBuildRef;
            this.nodeBuildingName.Trimming = System.Drawing.StringTrimming.EllipsisCharacter;
            // 
            // nodeRoomUse
            // 
            this.nodeRoomUse.DataPropertyName = "RoomUse";
            this.nodeRoomUse.EditEnabled = false;
            this.nodeRoomUse.IncrementalSearchEnabled = true;
            this.nodeRoomUse.LeftMargin = 3;
            this.nodeRoomUse.ParentColumn = this.tcRoomUse;
            this.nodeRoomUse.Trimming = System.Drawing.StringTrimming.EllipsisCharacter;
            // 
            // nodeDFWPH
            // 
            this.nodeDFWPH.DataPropertyName = "DFWPH";
            this.nodeDFWPH.IncrementalSearchEnabled = true;
            this.nodeDFWPH.LeftMargin = 3;
            this.nodeDFWPH.ParentColumn = this.tcDFWorkPlaneH;
            this.nodeDFWPH.Trimming = System.Drawing.StringTrimming.EllipsisCharacter;
            // 
            // nodeDFGS
            // 
            this.nodeDFGS.DataPropertyName = "DFGS";
            this.nodeDFGS.IncrementalSearchEnabled = true;
            this.nodeDFGS.LeftMargin = 3;
            this.nodeDFGS.ParentColumn = this.tcDFGridSize;
            this.nodeDFGS.Trimming = System.Drawing.StringTrimming.EllipsisCharacter;
            // 
            // nodeDFAM
            // 
            this.nodeDFAM.DataPropertyName = "DFAM";
            this.nodeDFAM.IncrementalSearchEnabled = true;
            this.nodeDFAM.LeftMargin = 3;
            this.nodeDFAM.ParentColumn = this.tcDFAM;
            this.nodeDFAM.Trimming = System.Drawing.StringTrimming.EllipsisCharacter;
            // 
            // nodeDDWPH
            // 
            this.nodeDDWPH.DataPropertyName = "DDWPH";
            this.nodeDDWPH.IncrementalSearchEnabled = true;
            this.nodeDDWPH.LeftMargin = 3;
            this.nodeDDWPH.ParentColumn = this.tcDDWorkPlaneH;
            this.nodeDDWPH.Trimming = System.Drawing.StringTrimming.EllipsisCharacter;
            // 
            // nodeDDGS
            // 
            this.nodeDDGS.DataPropertyName = "DDGS";
            this.nodeDDGS.IncrementalSearchEnabled = true;
            this.nodeDDGS.LeftMargin = 3;
            this.nodeDDGS.ParentColumn = this.tcDDGridSize;
            this.nodeDDGS.Trimming = System.Drawing.StringTrimming.EllipsisCharacter;
            // 
            // nodeDDAM
            // 
            this.nodeDDAM.DataPropertyName = "DDAM";
            this.nodeDDAM.IncrementalSearchEnabled = true;
            this.nodeDDAM.LeftMargin = 3;
            this.nodeDDAM.ParentColumn = this.tcDDAM;
            this.nodeDDAM.Trimming = System.Drawing.StringTrimming.EllipsisCharacter;
            // 
            // nodeEFZWPH
            // 
            this.nodeEFZWPH.DataPropertyName = "EFZWPH";
            this.nodeEFZWPH.IncrementalSearchEnabled = true;
            this.nodeEFZWPH.LeftMargin = 3;
            this.nodeEFZWPH.ParentColumn = this.tcEFZWPH;
            this.nodeEFZWPH.Trimming = System.Drawing.StringTrimming.EllipsisCharacter;
            // 
            // nodeEFZGS
            // 
            this.nodeEFZGS.DataPropertyName = "EFZGS";
            this.nodeEFZGS.IncrementalSearchEnabled = true;
            this.nodeEFZGS.LeftMargin = 3;
            this.nodeEFZGS.ParentColumn = this.tcEFZGridSize;
            this.nodeEFZGS.Trimming = System.Drawing.StringTrimming.EllipsisCharacter;
            // 
            // nodeEFZAM
            // 
            this.nodeEFZAM.DataPropertyName = "EFZAM";
            this.nodeEFZAM.IncrementalSearchEnabled = true;
            this.nodeEFZAM.LeftMargin = 3;
            this.nodeEFZAM.ParentColumn = this.tcEFZAM;
            this.nodeEFZAM.Trimming = System.Drawing.StringTrimming.EllipsisCharacter;
            // 
            // nodeVSCONOFF
            // 
            this.nodeVSCONOFF.DataPropertyName = "VSCONOFF";
            this.nodeVSCONOFF.EditEnabled = false;
            this.nodeVSCONOFF.IncrementalSearchEnabled = true;
            this.nodeVSCONOFF.LeftMargin = 3;
            this.nodeVSCONOFF.ParentColumn = this.tvboolVSC;
            this.nodeVSCONOFF.Trimming = System.Drawing.StringTrimming.EllipsisCharacter;
            // 
            // nodePOONOFF
            // 
            this.nodePOONOFF.DataPropertyName = "POONOFF";
            this.nodePOONOFF.EditEnabled = false;
            this.nodePOONOFF.IncrementalSearchEnabled = true;
            this.nodePOONOFF.LeftMargin = 3;
            this.nodePOONOFF.ParentColumn = this.tcboolPO;
            this.nodePOONOFF.Trimming = System.Drawing.StringTrimming.EllipsisCharacter;
            // 
            // nodeAPSHONOFF
            // 
            this.nodeAPSHONOFF.DataPropertyName = "APSHONOFF";
            this.nodeAPSHONOFF.IncrementalSearchEnabled = true;
            this.nodeAPSHONOFF.LeftMargin = 3;
            this.nodeAPSHONOFF.ParentColumn = this.tcboolAPSH;
            this.nodeAPSHONOFF.Trimming = System.Drawing.StringTrimming.EllipsisCharacter;
            // 
            // menRightClick
            // 
            this.menRightClick.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.annualProbableSunlightHoursToolStripMenuItem,
            this.toolStripSeparator5,
            this.daylightFactorToolStripMenuItem,
            this.setDFWPHToolStripMenuItem,
            this.setDFGSToolStripMenuItem,
            this.setDFAMWToolStripMenuItem,
            this.toolStripSeparator1,
            this.daylightDistributionToolStripMenuItem,
            this.setDDWPHToolStripMenuItem,
            this.setDDGSToolStripMenuItem,
            this.setDDAMToolStripMenuItem,
            this.toolStripSeparator2,
            this.eFZToolStripMenuItem,
            this.setEFZWPHToolStripMenuItem,
            this.setEFZGSToolStripMenuItem,
            this.setEFZAMToolStripMenuItem,
            this.toolStripSeparator3,
            this.vSCToolStripMenuItem,
            this.toolStripSeparator4,
            this.permanentOvershadowingToolStripMenuItem});
            this.menRightClick.Name = "menRightClick";
            this.menRightClick.Size = new System.Drawing.Size(245, 364);
            // 
            // annualProbableSunlightHoursToolStripMenuItem
            // 
            this.annualProbableSunlightHoursToolStripMenuItem.Checked = true;
            this.annualProbableSunlightHoursToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked;
            this.annualProbableSunlightHoursToolStripMenuItem.Name = "annualProbableSunlightHoursToolStripMenuItem";
            this.annualProbableSunlightHoursToolStripMenuItem.Size = new System.Drawing.Size(244, 22);
            this.annualProbableSunlightHoursToolStripMenuItem.Text = "Annual Probable Sunlight Hours";
            this.annualProbableSunlightHoursToolStripMenuItem.Click += new System.EventHandler(this.annualProbableSunlightHours_btnOnOff);
            // 
            // toolStripSeparator5
            // 
            this.toolStripSeparator5.Name = "toolStripSeparator5";
            this.toolStripSeparator5.Size = new System.Drawing.Size(241, 6);
            // 
            // daylightFactorToolStripMenuItem
            // 
            this.daylightFactorToolStripMenuItem.Checked = true;
            this.daylightFactorToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked;
            this.daylightFactorToolStripMenuItem.Name = "daylightFactorToolStripMenuItem";
            this.daylightFactorToolStripMenuItem.Size = new System.Drawing.Size(244, 22);
            this.daylightFactorToolStripMenuItem.Text = "Daylight Factor";
            this.daylightFactorToolStripMenuItem.Click += new System.EventHandler(this.daylightFactor_btnOnOff);
            // 
            // setDFWPHToolStripMenuItem
            // 
            this.setDFWPHToolStripMenuItem.Name = "setDFWPHToolStripMenuItem";
            this.setDFWPHToolStripMenuItem.Size = new System.Drawing.Size(244, 22);
            this.setDFWPHToolStripMenuItem.Text = "Set DF WPH";
            this.setDFWPHToolStripMenuItem.Visible = false;
            // 
            // setDFGSToolStripMenuItem
            // 
            this.setDFGSToolStripMenuItem.Name = "setDFGSToolStripMenuItem";
            this.setDFGSToolStripMenuItem.Size = new System.Drawing.Size(244, 22);
            this.setDFGSToolStripMenuItem.Text = "Set DF GS";
            this.setDFGSToolStripMenuItem.Visible = false;
            // 
            // setDFAMWToolStripMenuItem
            // 
            this.setDFAMWToolStripMenuItem.Name = "setDFAMWToolStripMenuItem";
            this.setDFAMWToolStripMenuItem.Size = new System.Drawing.Size(244, 22);
            this.setDFAMWToolStripMenuItem.Text = "Set DF AM";
            this.setDFAMWToolStripMenuItem.Visible = false;
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            this.toolStripSeparator1.Size = new System.Drawing.Size(241, 6);
            // 
            // daylightDistributionToolStripMenuItem
            // 
            this.daylightDistributionToolStripMenuItem.Checked = true;
            this.daylightDistributionToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked;
            this.daylightDistributionToolStripMenuItem.Name = "daylightDistributionToolStripMenuItem";
            this.daylightDistributionToolStripMenuItem.Size = new System.Drawing.Size(244, 22);
            this.daylightDistributionToolStripMenuItem.Text = "Daylight Distribution";
            this.daylightDistributionToolStripMenuItem.Click += new System.EventHandler(this.daylightDistribution_btnOnOff);
            // 
            // setDDWPHToolStripMenuItem
            // 
            this.setDDWPHToolStripMenuItem.Name = "setDDWPHToolStripMenuItem";
            this.setDDWPHToolStripMenuItem.Size = new System.Drawing.Size(244, 22);
            this.setDDWPHToolStripMenuItem.Text = "Set DD WPH";
            this.setDDWPHToolStripMenuItem.Visible = false;
            // 
            // setDDGSToolStripMenuItem
            // 
            this.setDDGSToolStripMenuItem.Name = "setDDGSToolStripMenuItem";
            this.setDDGSToolStripMenuItem.Size = new System.Drawing.Size(244, 22);
            this.setDDGSToolStripMenuItem.Text = "Set DD GS";
            this.setDDGSToolStripMenuItem.Visible = false;
            // 
            // setDDAMToolStripMenuItem
            // 
            this.setDDAMToolStripMenuItem.Name = "setDDAMToolStripMenuItem";
            this.setDDAMToolStripMenuItem.Size = new System.Drawing.Size(244, 22);
            this.setDDAMToolStripMenuItem.Text = "Set DD AM";
            this.setDDAMToolStripMenuItem.Visible = false;
            // 
            // toolStripSeparator2
            // 
            this.toolStripSeparator2.Name = "toolStripSeparator2";
            this.toolStripSeparator2.Size = new System.Drawing.Size(241, 6);
            // 
            // eFZToolStripMenuItem
            // 
            this.eFZToolStripMenuItem.Checked = true;
            this.eFZToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked;
            this.eFZToolStripMenuItem.Name = "eFZToolStripMenuItem";
            this.eFZToolStripMenuItem.Size = new System.Drawing.Size(244, 22);
            this.eFZToolStripMenuItem.Text = "Equivalent First Zone";
            this.eFZToolStripMenuItem.Click += new System.EventHandler(this.eFZ_btnOnOff);
            // 
            // setEFZWPHToolStripMenuItem
            // 
            this.setEFZWPHToolStripMenuItem.Name = "setEFZWPHToolStripMenuItem";
            this.setEFZWPHToolStripMenuItem.Size = new System.Drawing.Size(244, 22);
            this.setEFZWPHToolStripMenuItem.Text = "Set EFZ WPH";
            this.setEFZWPHToolStripMenuItem.Visible = false;
            // 
            // setEFZGSToolStripMenuItem
            // 
            this.setEFZGSToolStripMenuItem.Name = "setEFZGSToolStripMenuItem";
            this.setEFZGSToolStripMenuItem.Size = new System.Drawing.Size(244, 22);
            this.setEFZGSToolStripMenuItem.Text = "Set EFZ GS";
            this.setEFZGSToolStripMenuItem.Visible = false;
            // 
            // setEFZAMToolStripMenuItem
            // 
            this.setEFZAMToolStripMenuItem.Name = "setEFZAMToolStripMenuItem";
            this.setEFZAMToolStripMenuItem.Size = new System.Drawing.Size(244, 22);
            this.setEFZAMToolStripMenuItem.Text = "Set EFZ AM";
            this.setEFZAMToolStripMenuItem.Visible = false;
            // 
            // toolStripSeparator3
            // 
            this.toolStripSeparator3.Name = "toolStripSeparator3";
            this.toolStripSeparator3.Size = new System.Drawing.Size(241, 6);
            // 
            // vSCToolStripMenuItem
            // 
            this.vSCToolStripMenuItem.Checked = true;
            this.vSCToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked;
            this.vSCToolStripMenuItem.Name = "vSCToolStripMenuItem";
            this.vSCToolStripMenuItem.Size = new System.Drawing.Size(244, 22);
            this.vSCToolStripMenuItem.Text = "Vertical Sky Component";
            this.vSCToolStripMenuItem.Click += new System.EventHandler(this.vSC_btnOnOff);
            // 
            // toolStripSeparator4
            // 
            this.toolStripSeparator4.Name = "toolStripSeparator4";
            this.toolStripSeparator4.Size = new System.Drawing.Size(241, 6);
            // 
            // permanentOvershadowingToolStripMenuItem
            // 
            this.permanentOvershadowingToolStripMenuItem.Name = "permanentOvershadowingToolStripMenuItem";
            this.permanentOvershadowingToolStripMenuItem.Size = new System.Drawing.Size(244, 22);
            this.permanentOvershadowingToolStripMenuItem.Text = "Permanent Overshadowing";
            this.permanentOvershadowingToolStripMenuItem.Click += new System.EventHandler(this.permanentOvershadowing_btnOnOff);
            // 
            // ctrlCalculationSettings
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tvInputs);
            this.Name = "ctrlCalculationSettings";
            this.Size = new System.Drawing.Size(707, 442);
            this.menRightClick.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}
