/*
 * Holds library entries (library name, Guid, display name) for ObjectListView lists, and builds
 * and attaches the lists' columns. LibraryRecord shows its Guid as text and a stock flag from
 * U.LibraryObjectIsStock. ListersHelper makes columns whose AspectName binds to such record
 * properties, then adds them to a list view.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using BrightIdeasSoftware;
using WelnoVex.AirportDesignEditor.Helpers;

namespace WelnoVex.AirportDesignEditor.Listers
{
    public class LibraryRecord
    {
        public LibraryRecord()
        {

        }

        public LibraryRecord(string lib, Guid guid, string name)
        {
            Library = lib;
            Guid = guid;
            Name = name;
        }

        public string Library { get; set; }

        /// <summary>
        /// Text form of Guid, rebuilt on every read, so a column can bind to it by AspectName.
        /// </summary>
        public string GuidString { get { return Guid.ToString(); } }

        public Guid Guid { get; set; }

        public string Name { get; set; }

        public bool IsStock
        {
            get
            {
                // Not cached; evaluated on every get.
                return U.LibraryObjectIsStock(this.Guid);
            }
        }
    }

    public static class ListersHelper
    {
        public static OLVColumn NewOlvColumn(string name, string aspectName, int width, HorizontalAlignment alignment,
            bool isVisble)
        {
            // Width bounds use integer math: width 100 gives 50 to 300, while width 1 gives a
            // minimum of 0.
            return new OLVColumn
                       {
                           Name = name + @"Column",
                           Text = name,
                           AspectName = aspectName,
                           Width = width,
                           MinimumWidth = width / 2,
                           MaximumWidth = width * 3,
                           TextAlign = alignment,
                           IsVisible = isVisble
                       };
        }

        public static void AddObjectListViewColumns(BrightIdeasSoftware.ObjectListView varListView, List<OLVColumn> columns)
        {
            varListView.AllColumns.AddRange(columns);
            // Adding to AllColumns alone does not display anything; rebuilding refreshes the shown
            // columns from AllColumns.
            varListView.RebuildColumns();
        }
    }
}
