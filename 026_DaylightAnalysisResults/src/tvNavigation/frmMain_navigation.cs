/*
 * Builds and refreshes a navigation tree for the main form through one shared tvNav instance.
 * Initialise installs a fresh model and three fixed top-level nodes, then fills the Calculations
 * and Zones nodes from DAResultDocument.data. The same filling runs again each time the document
 * raises DocumentChanged. Clicking a node raises NavItemChanged with the selected nNavItem, which
 * carries the control to show. Initialise must run before any DocumentChanged event, since the
 * handler uses the nodes it creates.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using DaylightAnalysisResults.ctrls;
using DaylightAnalysisResults.ctrls.SettingCtrls;
using DaylightAnalysisResults.data;
using DaylightAnalysisResults.Properties;
using EDSL.Controls.Tree;

namespace DaylightAnalysisResults.tvNavigation
{
    class navModel : TreeModel
    {
        public navModel() : base() { }
    }
    class nNavItem : Node
    {
        public string strName;
        public System.Drawing.Bitmap Icon = null;
        public ctrlBase AssociatedControl = null;
        public nNavItem(string name) { strName = name; }
        public nNavItem(string name, ctrlBase AssociatedCtrl) { strName = name; AssociatedControl = AssociatedCtrl; }
        /// <summary>
        /// The icon is converted to a bitmap once, when the node is built.
        /// </summary>
        public nNavItem(string Name, ctrlBase AssociatedCtrl, Icon NodeIcon) : this(Name, AssociatedCtrl) { Icon = NodeIcon.ToBitmap(); }

    }
    class tvNav
    {
        #region member variables
        //declare variables used
        static tvNav instance;
        List<nNavItem> navItems;
        TreeViewAdv treeView = null;

        /// <summary>
        /// While false, a calculation node appears only when the document has a result set for that
        /// type.
        /// </summary>
        bool showEmpty = false;

        frmMain mainForm;
        #endregion

        #region delegate declaration
        public delegate void NavItemChangedEventHandler(nNavItem sender);
        public event NavItemChangedEventHandler NavItemChanged;
        #endregion

        private tvNav(frmMain MainForm)
        {
            mainForm = MainForm;
            DAResultDocument.DocumentChanged += new DAResultDocument.DataChangedEventHandler(DocumentChangedEventHandler);
        }

        /// <summary>
        /// The form argument is used only on the first call; later calls return the existing
        /// instance and ignore it.
        /// </summary>
        public static tvNav get(frmMain MainForm)
        {
            if (instance == null)
                instance = new tvNav(MainForm);
            return instance;
        }

        nNavItem iCalculationType;
        nNavItem iZones;

        public void Initialise(TreeViewAdv treevNav)
        {
            treeView = treevNav;
            navItems = new List<nNavItem>();

            //Setting the model initialises the tree view - this must be done before adding nodes
            navModel model = new navModel();
            treevNav.Model = model;

            //Pre-populate the navigation list
            nNavItem n0 = new nNavItem("Document Information", new ctrlDocInfo(mainForm), Resources.information);
            model.Nodes.Add(n0);

            iCalculationType = new nNavItem("Calculations", null, Resources.calculator);
            model.Nodes.Add(iCalculationType);

            iZones = new nNavItem("Zones", null, Resources.zone_pair_blue_red);
            model.Nodes.Add(iZones);

            // Runs after the root nodes exist, because it adds its nodes beneath iCalculationType
            // and iZones.
            loadVariableNodes();

            treevNav.NodeMouseClick += new EventHandler<TreeNodeAdvMouseEventArgs>(treevNav_NodeMouseClick);
        }

        private void populateZoneNodeUniversal()
        {
            // This Settings node has no associated control.
            iZones.Nodes.Add(new nNavItem("Settings"));
            iZones.Nodes.Add(new nNavItem("Zone Diagrams", new ctrlRptView(MiscReportTypes.ZoneDrawings)));
        }

        private void loadVariableNodes()
        {
            #region Load Gen
            // Both branches are emptied first, so a reload after a document change does not
            // duplicate nodes.
            iCalculationType.Nodes.Clear();
            iZones.Nodes.Clear();

            populateZoneNodeUniversal();

            //Create calculation type nodes
            foreach (CalculationType calcType in Enum.GetValues(typeof(CalculationType)))
            {
                nNavItem calc = null;
                //If we are showing empty, show regardless of whether there are any results, otherwise ensure there are goods in there.
                if ((DAResultDocument.data.getResultSet(calcType) != null || showEmpty))
                {
                    // Each calculation node gets a summary control plus Settings and Report
                    // children for the same type.
                    calc = new nNavItem(DaylightAnalysisResults.data.enums.GetDescriptionFromEnumValue(calcType), new ctrlCalculationSummary(calcType));
                    iCalculationType.Nodes.Add(calc);
                    calc.Nodes.Add(new nNavItem("Settings", ctrlSettingsBase.getCtrl(calcType)));
                    calc.Nodes.Add(new nNavItem("Report", new ctrlRptView(calcType)));
                }
            }

            //Create Zone Comparison nodes

            foreach (ZoneData zd in DAResultDocument.data.ZoneData.Values)
            {
                // One node per zone, in the order the ZoneData dictionary enumerates its values.
                iZones.Nodes.Add(new nNavItem(zd.Name, new ctrlRptView(MiscReportTypes.SingleZoneReport, zd), Resources.bullet_white));
            }

            #endregion Load Gen
        }

        private void DocumentChangedEventHandler()
        {
            loadVariableNodes();
        }

        void treevNav_NodeMouseClick(object sender, TreeNodeAdvMouseEventArgs e)
        {
            if (treeView.SelectedNode != null)
            {
                // The node's Tag is cast to nNavItem; every node this class adds is an nNavItem.
                RaiseNavItemChangedEvent((nNavItem)treeView.SelectedNode.Tag);
            }
        }

        private void RaiseNavItemChangedEvent(nNavItem sender)
        {
            // With no subscribers the click is ignored.
            if (NavItemChanged != null)
                NavItemChanged(sender);
        }
    }
}
