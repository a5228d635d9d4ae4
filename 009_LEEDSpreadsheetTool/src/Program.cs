/*
 * Starts the Windows Forms application on the Wizard form. It also defines a tree node that holds
 * a string array and a check state, and a helper that fetches images from project resources by
 * name.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.Resources;
using EDSL.Controls.Tree;
using LEEDSpreadsheetTool.Properties;

namespace LEEDSpreadsheetTool
{
    class DisplayParent : Node 
    {
        private string[] itemArray;
        private CheckState checkedState;

        public DisplayParent(string[] stringArray)
        {
            itemArray = stringArray;
        }
        public string Item1
        {
            // Exposes only index 0, and throws if the array is null or empty.
            get { return itemArray[0]; }
        }
        public CheckState CheckedState
        {
            get { return checkedState; }
            set
            {
                checkedState = value;
            }
        
    }
    }
    static class Program
    {
        /// <summary>
        /// The main entry point for the application.
        /// </summary>
        [STAThread]
        static void Main()
        {
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);

            Application.Run(new Wizard());
        }
    }
    public static class RManager
    {
        public static Image getImage(string ImageName)
        {
            // Returns null when no resource has that name or the resource is not an Image, because
            // of the as cast.
            return Resources.ResourceManager.GetObject(ImageName) as Image;
        }
    }
}
