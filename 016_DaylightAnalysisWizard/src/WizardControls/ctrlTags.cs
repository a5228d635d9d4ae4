/*
 * Lets the user build building-reference and room-use tags and assign them to zones of the
 * existing and proposed models by drag and drop. EnterForward gathers every tag already on the
 * zones into tagsListField, whose change handler files each tag into a per-type list by prefix and
 * refreshes the left tree. The radio buttons pick which type list that tree shows. Zones with the
 * same name in both documents share one zoneNode in the right tree. Drops, deletes and clears act
 * on those zone nodes, and isValid saves both documents.
 */
using DaylightAnalysis;
using EDSL.Controls.Tree;
using EDSL.Controls.Tree.NodeControls;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Linq;
using System.Windows.Forms;

namespace DaylightAnalysisWizard.WizardControls
{
    public partial class ctrlTags : ctrlBase
    {
        private WizardIO storage = WizardIO.get();

        /// <summary>
        /// Starts as BuildingRef to match the radio button the designer checks by default.
        /// </summary>
        private tagTypes curTagType = tagTypes.BuildingRef;
        private TagList tagsListField;
        private List<ZoneTag> buildingRefTagsListField;
        private List<ZoneTag> roomUseTagsListField;

        private TreeModel modelTags;
        private TreeModel modelZones;

        /// <summary>
        /// Keyed by zone name, so a zone present in both the existing and proposed documents
        /// appears as a single row.
        /// </summary>
        private Dictionary<string, zoneNode> zoneNodes = new Dictionary<string, zoneNode>();

        public event rbtnChangedEventHandler rbtnChanged;
        public delegate void rbtnChangedEventHandler(tagTypes tt);

        public ctrlTags()
        {
            InitializeComponent();

            // Any radio button change rebuilds the tag tree through updateTags.
            rbtnChanged += new rbtnChangedEventHandler(updateTags);
            tvZones.MouseClick += new MouseEventHandler(rightClickHandler);
        }

        public override void EnterForward()
        {
            // The handler must be attached and both type lists created before setupTagTreeview
            // adds tags; otherwise the added tags would never reach the per-type lists or the
            // tree.
            tagsListField = new TagList();
            tagsListField.CollectionChanged += new NotifyCollectionChangedEventHandler(tagsListChangedEventHandler);
            modelTags = new TreeModel();
            modelZones = new TreeModel();
            buildingRefTagsListField = new List<ZoneTag>();
            roomUseTagsListField = new List<ZoneTag>();
            tvTags.Model = modelTags;
            tvZones.Model = modelZones;
            setupTagTreeview();
            setupZoneTreeview();
        }

        /// <summary>
        /// Saves both documents as the step is left and always lets the wizard continue.
        /// </summary>
        public override bool isValid()
        {
            if (storage.ExistingT3D != null)
                storage.ExistingT3D.Save();
            if (storage.ProposedT3D != null)
                storage.ProposedT3D.Save();
            return true;
        }

        public void setupTagTreeview()
        {
            List<string> TagsList = null;

            // Both calls share one list, so a tag found in both documents is listed once.
            getTags(ref TagsList, storage.ExistingT3D);
            getTags(ref TagsList, storage.ProposedT3D);

            if (TagsList == null)
                return;

            foreach (string tag in TagsList)
            {
                tagsListField.Add(new ZoneTag(tag));
            }

            tvTags.ItemDrag += new ItemDragEventHandler(startDragTags);
        }

        /// <summary>
        /// Creates the list on first use and appends each distinct tag from used and unused zones
        /// alike. Example: existing zones tagged BR_A and RU_X, proposed zones tagged BR_A and
        /// BR_B, give BR_A, RU_X, BR_B.
        /// </summary>
        private void getTags(ref List<string> TagsList, T3DDocument doc)
        {
            if (TagsList == null)
                TagsList = new List<string>();
            if (doc != null)
            {
                foreach (Zone z in doc.Zones.Values)
                {
                    foreach (string tag in z.Tags)
                    {
                        if (!TagsList.Contains(tag))
                            TagsList.Add(tag);
                    }
                }
            }
        }

        /// <summary>
        /// Routes each added tag by its TagPrefix; a tag with neither "BR" nor "RU" joins no list
        /// and never appears in the tree. The tree is rebuilt only when the tag belongs to the type
        /// on show.
        /// </summary>
        private void tagsListChangedEventHandler(object sender, NotifyCollectionChangedEventArgs e)
        {
            IList iList = e.NewItems;

            if (iList != null)
            {
                foreach (ZoneTag z in iList)
                {
                    if (z.TagPrefix == "BR")
                    {
                        buildingRefTagsListField.Add(z);
                        if(curTagType==tagTypes.BuildingRef)
                            updateTags(tagTypes.BuildingRef);
                    }
                    if (z.TagPrefix == "RU")
                    {
                        roomUseTagsListField.Add(z);
                        if(curTagType == tagTypes.RoomUse)
                            updateTags(tagTypes.RoomUse);
                    }
                }

            }

            IList iList2 = e.OldItems;

            // OldItems is read only for a Remove action, where it holds the removed tags.
            if (e.Action == NotifyCollectionChangedAction.Remove)
            {
                foreach (ZoneTag z in iList2)
                {
                    modelTags.Nodes.Remove(z);
                }
            }
        }

        /// <summary>
        /// Clears the tag model one node at a time from the front, then refills it from the list
        /// for the given type.
        /// </summary>
        private void updateTags(tagTypes tagtype)
        {
            while (modelTags.Nodes.Count > 0)
                modelTags.Nodes.RemoveAt(0);
            if (tagtype == tagTypes.BuildingRef)
            {
                foreach (ZoneTag zt in buildingRefTagsListField)
                {
                    modelTags.Nodes.Add(zt);
                }
            }
            else if (tagtype == tagTypes.RoomUse)
            {
                foreach (ZoneTag zt in roomUseTagsListField)
                {
                    modelTags.Nodes.Add(zt);
                }
            }
        }

        private void rbtnBuildingRef_CheckedChanged(object sender, EventArgs e)
        {
            curTagType = tagTypes.BuildingRef;
            if (rbtnChanged != null)
                rbtnChanged(tagTypes.BuildingRef);
            // Repaints the zone tree so its Tag column is redrawn after the type switch.
            tvZones.Invalidate();
        }

        private void rbtnRoomUse_CheckedChanged(object sender, EventArgs e)
        {
            curTagType = tagTypes.RoomUse;
            if (rbtnChanged != null)
                rbtnChanged(tagTypes.RoomUse);
            tvZones.Invalidate();
        }

        private void setupZoneTreeview()
        {
            // Existing zones are added first, so a same-named proposed zone is attached to the
            // existing zone's node.
            if (storage.ExistingT3D != null)
                addZoneNodes(storage.ExistingT3D);
            if (storage.ProposedT3D != null)
                addZoneNodes(storage.ProposedT3D);
            foreach (zoneNode zn in zoneNodes.Values)
            {
                modelZones.Nodes.Add(zn);
            }

            tvZones.DragOver += new DragEventHandler(dragOverZones);
            tvZones.DragDrop += new DragEventHandler(dropOverZones);

        }

        private void addZoneNodes(T3DDocument doc)
        {
            foreach (Zone z in doc.Zones.Values)
            {
                // Zones with IsUsed false get no row.
                if (z.IsUsed)
                {
                    if (zoneNodes.ContainsKey(z.Name))
                    {
                        zoneNodes[z.Name].addAssociatedZone(z);
                    }
                    else
                    {
                        zoneNode zn = new zoneNode(this, z);
                        zoneNodes.Add(zn.Name, zn);
                    }
                }
            }
        }

        private void startDragTags(object sender, ItemDragEventArgs e)
        {
            tvTags.DoDragDropSelectedNodes(DragDropEffects.Move);
        }

        /// <summary>
        /// A move is offered whenever several zones are selected, even off a node; with zero or one
        /// selected, only when the cursor is over a node.
        /// </summary>
        private void dragOverZones(object sender, DragEventArgs e)
        {
            TreeNodeAdv drop_node = tvZones.DropPosition.Node;
            if (tvZones.SelectedNodes.Count > 1)
            {
                e.Effect = DragDropEffects.Move;
            }
            else if (drop_node != null)
            {
                e.Effect = DragDropEffects.Move;
            }
            else
            {
                e.Effect = DragDropEffects.None;
            }
        }

        private void dropOverZones(object sender, DragEventArgs e)
        {
            // The dropped tag is taken from the tag tree's current selection, not from the drag
            // data.
            ZoneTag zt = (ZoneTag)tvTags.SelectedNode.Tag;
            if (zt == null)
                return;
            List<zoneNode> selectedZoneNodes = new List<zoneNode>();
            foreach (TreeNodeAdv node in tvZones.SelectedNodes)
            {
                selectedZoneNodes.Add((zoneNode)node.Tag);
            }
            // With several zones selected the tag goes to all of them wherever it lands; with zero
            // or one selected it goes only to the node under the cursor, whether or not that node
            // is selected. Example: three zones selected, so all three get the tag.
            if (selectedZoneNodes.Count > 1)
            {
                foreach (zoneNode zonenode in selectedZoneNodes)
                {
                    zonenode.setTag(zt);
                }
            }
            else
            {
                ((zoneNode)tvZones.DropPosition.Node.Tag).setTag(zt);
            }
            tvZones.Invalidate();
        }

        private void btnNewTag_Click(object sender, EventArgs e)
        {
            frmTagTextBox frmTags = new frmTagTextBox();
            frmTags.StartPosition = FormStartPosition.CenterParent;
            frmTags.ShowDialog();
            if (frmTags.DialogResult != DialogResult.OK)
                return;
            string txtBoxName = frmTags.labelText;
            string fullName = "";
            // The prefix follows the shown type, so typing "Office" under Room Use gives
            // "RU_Office".
            switch (curTagType)
            {
                case tagTypes.BuildingRef:
                    fullName = "BR_";
                    break;
                case tagTypes.RoomUse:
                    fullName = "RU_";
                    break;
                default:
                    break;
            }
            // The collection-changed handler then files the new tag and refreshes the tree.
            tagsListField.Add(new ZoneTag(fullName + txtBoxName));
        }

        private void btnTagDelete_Click(object sender, EventArgs e)
        {
            if (tvTags.SelectedNodes.Count == 0)
                return;
            ZoneTag zt = (ZoneTag)tvTags.SelectedNode.Tag;
            if (zt == null)
                return;
            if (MessageBox.Show("Are you sure you want to delete all references to " + zt.Name + "?", "Delete Tag", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
            {
                // Strips the tag from every zone node, not only the selected ones.
                foreach (zoneNode zn in zoneNodes.Values)
                {
                    zn.deleteZoneTag(zt);
                }
                // Removing from tagsListField also drops the tree node through the
                // collection-changed handler.
                tagsListField.Remove(zt);
                // Only the list for the shown type is touched, which is the type the selected tag
                // was drawn from.
                if (curTagType == tagTypes.BuildingRef)
                    buildingRefTagsListField.Remove(zt);
                if (curTagType == tagTypes.RoomUse)
                    roomUseTagsListField.Remove(zt);
                tvTags.Invalidate();
                tvZones.Invalidate();
            }
        }

        public void rightClickHandler(object sender, MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Right)
            {
                // The menu opens only when at least one zone is selected, at the screen position
                // of the cursor.
                if (tvZones.SelectedNodes.Count == 0)
                    return;
                cmsRightClick.Show(Cursor.Position);
            }
        }

        /// <summary>
        /// Calls ClearCurrentTag on each selected zone node, then repaints the zone tree.
        /// </summary>
        private void clearTagsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            var selectedItems = tvZones.SelectedNodes;
            if (selectedItems.Count == 0)
                return;
            List<zoneNode> selectedZoneNodes = new List<zoneNode>();
            foreach (TreeNodeAdv node in selectedItems)
            {
                selectedZoneNodes.Add((zoneNode)node.Tag);
            }
            foreach (zoneNode zonenode in selectedZoneNodes)
            {
                zonenode.ClearCurrentTag();
            }
            tvZones.Invalidate();
        }
    }
}
