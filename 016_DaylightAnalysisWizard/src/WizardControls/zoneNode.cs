using System.Collections.Generic;

using DaylightAnalysis;
using EDSL.Controls.Tree;

namespace DaylightAnalysisWizard.WizardControls
{
    //Class to make it easier to manipulate zones while calculating.
    public class zoneNode : Node
    {
        private string nameField;
        private string zoneSetField;

        //Tag that is currently displayed
        private ZoneTag displayTagField;

        //Name of the room use, if set.
        private ZoneTag roomUseField;

        //Name of the building reference, if set.
        private ZoneTag buildingRefField;

        //The actual Zones that this object will represent (Grids and daylight openings too).
        private List<Zone> associatedZonesField;

        //currently displayed tag type.
        private tagTypes curDisplayedTagTypeField = tagTypes.BuildingRef;


        public zoneNode(ctrlTags parent, Zone associatedZone)
        {
            // The field is always null here, so this branch always runs and the list starts with
            // just this one zone.
            if (associatedZonesField == null)
            {
                associatedZonesField = new List<Zone>();
                associatedZonesField.Add(associatedZone);
            }

            // Subscribes to the parent's radio button event; nothing unsubscribes, so the parent
            // keeps this node alive.
            parent.rbtnChanged += updateDisplayTag;

            setZoneSet();

            initTags();
            
        }

        public zoneNode(ctrlTags parent, List<Zone> associatedZones)
        {
            parent.rbtnChanged += updateDisplayTag;
            this.associatedZonesField = associatedZones;
            setZoneSet();
            initTags();
        }

        /// <summary>
        /// Sets the zone set name shared by every associated zone, or "Various" if any differ;
        /// stays null when there are no zones.
        /// </summary>
        private void setZoneSet()
        {
            string currentSet = null;
            foreach (Zone z in associatedZonesField)
            {
                if (currentSet == null)
                {
                    currentSet = z.ZoneSet.Name;
                }
                if (currentSet != z.ZoneSet.Name)
                {
                    // Once "Various" is set, every later zone differs from it too, so the value
                    // sticks.
                    currentSet = "Various";
                }
            }

            zoneSetField = currentSet;
        }

        //Initialises the various tags. Only makes a tag if everything has the same name.
        private void initTags()
        {
            //Find Room use
            
                foreach (Zone z in associatedZonesField)  //for each zone associated with this one, remove inconsistent tags.
                {
                    // Starts from the first zone that has a room use; zones before it with a null
                    // room use are not compared.
                    if (roomUseField == null && z.RoomUse != null)
                    {
                        roomUseField = new ZoneTag(z.RoomUse);
                    }
                    if (roomUseField != null)
                    {
                        //if this zone has a different tag than displayed, clear this tag out of the node.
                        if (roomUseField.Name != z.RoomUse)
                        {
                            // A later zone with a different room use, including null, means there
                            // is no common tag, so none is kept.
                            roomUseField = null;
                            break;
                        }
                    }
                }
          

            //Find Building Ref

                foreach (Zone z in associatedZonesField)  //for each zone associated with this one, remove inconsistent tags.
                {
                    // Same rule as room use: one building tag is kept only if every zone from the
                    // first tagged one onwards shares its name.
                    if (buildingRefField == null && z.BuildingName != null)
                    {
                        buildingRefField = new ZoneTag(z.BuildingName);
                    }
                    if (buildingRefField != null)
                    {
                        //if this zone has a different tag than displayed, clear this tag out of the node.
                        if (buildingRefField.Name != z.BuildingName)
                        {
                            buildingRefField = null;
                            break;
                        }
                    }
                }


            //initialise what is currently displayed.
            displayTagField = buildingRefField;

        }
        /// <summary>
        /// Saves edits to the tag being shown before switching, so a tag set while in one mode is
        /// not lost when the user changes mode.
        /// </summary>
        private void updateDisplayTag(tagTypes tt)
        {
            storeCurrentlyDisplayed();

            switch (tt)
            {
                case tagTypes.RoomUse:
                    //If currently displaying roomUse, just change the associated variable.
                    displayTagField = roomUseField;
                    curDisplayedTagTypeField = tagTypes.RoomUse;
                    break;
                case tagTypes.BuildingRef:
                    //If currently displaying buildingRef, just change the associated variable.
                    displayTagField = buildingRefField;
                    curDisplayedTagTypeField = tagTypes.BuildingRef;
                    break;
            }
        }

        //Stores whatever is currently displayed in the session
        private void storeCurrentlyDisplayed()
        {
            // Writes the displayed tag back into whichever field matches the current mode; setTag
            // depends on this to keep the two in step.
            switch(curDisplayedTagTypeField)
            {
                //If displaying a roomUse, store it.
                case tagTypes.RoomUse:
                    roomUseField = displayTagField;
                    break;
                //If displaying a buildingRef, store it.
                case tagTypes.BuildingRef:
                    buildingRefField = displayTagField;
                    break;
            }
          

        }

        /// <summary>
        /// Neither the zone set nor the tags are recomputed, so they still describe only the
        /// earlier zones.
        /// </summary>
        public void addAssociatedZone(Zone zone)
        {
            associatedZonesField.Add(zone);
        }

        /************Methods for manipulating tags for each zone ***************/

        //Deletes the tag from the node and all zones.
        public void deleteZoneTag(ZoneTag tag)
        {


            //If displayed tag name matches this tag, delete it.
            if (roomUseField != null)
            {
                // Tags are matched by name only, so a room use and a building ref with the same
                // text are both cleared.
                if (roomUseField.Name == tag.Name)
                {
                    //if the currently displayed thing is roomUse, remove it.
                    if (curDisplayedTagTypeField == tagTypes.RoomUse)
                    {
                        displayTagField = null;
                    }

                    roomUseField = null;
                    
                }
            }



            //If displayed tag name matches this tag, delete it.
            if (buildingRefField != null)
            {
                if (buildingRefField.Name == tag.Name)
                {
                    if (curDisplayedTagTypeField == tagTypes.BuildingRef)
                    {
                        displayTagField = null;
                    }

                    buildingRefField = null;

                }
            }

            //Remove the tag text from all zones.
            foreach (Zone z in associatedZonesField)
            {
                // Zones get null here, whereas ClearCurrentTag writes an empty string.
                if (z.RoomUse == tag.Name)
                {
                    z.RoomUse = null;
                }
                if (z.BuildingName == tag.Name)
                {
                    z.BuildingName = null;
                }
            }

        }

        public void ClearCurrentTag()
        {
            foreach (Zone z in associatedZonesField)
            {
                // Only the field for the mode on display is blanked; the other tag on each zone is
                // left as it was.
                switch (curDisplayedTagTypeField)
                {
                    case tagTypes.BuildingRef:
                        z.BuildingName = "";
                        break;
                    case tagTypes.RoomUse:
                        z.RoomUse = "";
                        break;
                }
            }

            if (curDisplayedTagTypeField == tagTypes.BuildingRef)
            {
                this.buildingRefField = null;
            }

            if (curDisplayedTagTypeField == tagTypes.RoomUse)
            {
                this.roomUseField = null;
            }

            displayTagField = null;
        }
        /*****************Getter functions *********************/

        //Returns the name of the first associated zone.
        public string Name
        {
            get
            {
                // Cached on first read; throws if the list is empty.
                if (nameField == null && associatedZonesField != null)
                {
                    nameField = associatedZonesField[0].Name;
                }

                return nameField;
            }
        }

        //Returns the partial name of the displayed tag.
        public string DisplayTag
        {
            get
            {
                if (displayTagField== null)
                {
                    return "";
                }
                else
                {
                    return displayTagField.PartialName;
                }
            }
        }

        //Return the name of the zoneset.
        public string ZoneSet
        {
            get { return zoneSetField; }
        }


        /********************Setter Functions **********************/
        public void setTag(ZoneTag tag)
        {
            // The displayed tag is set first so storeCurrentlyDisplayed copies it into the field
            // for the current mode.
            displayTagField = tag;
            storeCurrentlyDisplayed();

            switch (curDisplayedTagTypeField)
            {
                //If currently displaying roomUse, set each zone'd room use.
                case tagTypes.RoomUse:
                    foreach (Zone z in associatedZonesField)
                    {
                        // A null tag throws here, after the displayed tag has already been
                        // changed.
                        z.RoomUse = tag.Name;
                    }
                    break;
                //If currently displaying Buildingref, set each zones' buildingRef.
                case tagTypes.BuildingRef:
                    foreach (Zone z in associatedZonesField)
                    {
                        z.BuildingName = tag.Name;
                    }
                    break;

            }
        }

    }
}
