/*
 * Wraps a TAS3D Zone and copies its name, floor area, zone set name, used flag and GUID at
 * construction; it also holds the windows that belong to the zone. It acts both as a tree node,
 * whose Children are its windows, and as a tree model whose children are the same Windows
 * collection.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using WindowSunDurationCalculator.Tree;
using WindowSunDurationCalculator.misc;
using TAS3D;

namespace WindowSunDurationCalculator.Model
{
    public class TasZone : ITreeListItem, ITreeModel
    {
        public ObservableCollection<TasWindow> Windows { get; set; }
        private Zone _zone { get; set; }
        public Zone NativeObject => _zone;

        //ITreeListItem
        public string Name { get; private set; }
        public double Area { get; private set; }
        public string ZoneSet { get; private set; }
        public bool IsUsed { get; private set; }
        public Guid GUID { get; private set; }
        /// <summary>
        /// Each read builds a new collection copied from Windows, so edits to the returned
        /// collection do not reach Windows, and windows added to Windows later do not appear in a
        /// copy already taken.
        /// </summary>
        public ObservableCollection<ITreeListItem> Children => new ObservableCollection<ITreeListItem>(Windows);

        public TasZone(Zone zone)
        {
            Windows = new ObservableCollection<TasWindow>();
            _zone = zone;
            Name = zone.name;
            Area = zone.floorArea;
            ZoneSet = zone.zoneSet.name;
            IsUsed = Convert.ToBoolean(zone.isUsed);
            GUID = new Guid(zone.GUID);
        }

        #region ITreeModel Members
        public IEnumerable GetChildren(object parent)
        {
            return Windows;
        }

        /// <summary>
        /// The parent argument is ignored, so any node asked about reports whether this zone has
        /// windows at all.
        /// </summary>
        public bool HasChildren(object parent)
        {
            return Windows.Count > 0;
        }
        #endregion
    }
}
