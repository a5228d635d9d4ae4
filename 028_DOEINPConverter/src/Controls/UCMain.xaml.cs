/*
 * WPF user control whose event handlers do no work themselves. Each handler forwards to the
 * matching method on the MainForm held in PMF, and only while doEvents is true. The host can
 * therefore wire up the control and set initial values without the forwarded handlers firing. PMF
 * must be assigned before doEvents is turned on, because every forwarding call dereferences it.
 */
using System.Windows.Controls;
using System.Windows;

namespace DOE_INP_Converter.Controls
{
    /// <summary>
    /// Interaction logic for UCMain.xaml
    /// </summary>
    public partial class UCMain : UserControl
    {
        /// <summary>
        /// Owner form that receives every forwarded event. Nothing in this control assigns it, so
        /// it must be set from outside.
        /// </summary>
        public MainForm PMF;
        /// <summary>
        /// Starts false, so any events raised during InitializeComponent and later setup are
        /// ignored until it is set true.
        /// </summary>
        public bool doEvents = false;
        public UCMain()
        {
            this.InitializeComponent();
        }

        private void btnSelectSourceFile_Click(object sender, RoutedEventArgs e)
        {
            if (doEvents)
            {
                PMF.btnSelectSourceFile_Click(sender, e);
            }
        }

        public void btnDestinationFolder_Click(object sender, RoutedEventArgs e)
        {
            if (doEvents)
            {
                PMF.btnDestinationFolder_Click(sender, e);
            }
        }

        public void btnDOELibraries_Click(object sender, RoutedEventArgs e)
        {
            if (doEvents)
            {
                PMF.btnDOELibraries_Click(sender, e);
            }
        }

        public void checkThermalBridging_CheckedChanged(object sender, RoutedEventArgs e)
        {
            if (doEvents)
            {
                PMF.checkThermalBridging_CheckedChanged(sender, e);
            }
        }

        public void tbAHT_TextChanged(object sender, TextChangedEventArgs e)
        {
            if (doEvents)
            {
                // WPF raises TextChanged on every change to the text, so this forwards each edit
                // rather than only finished input.
                PMF.tbAHT_TextChanged(sender, e);
            }
        }

        public void rbGALDAVIA_CheckedChanged(object sender, RoutedEventArgs e)
        {
            if (doEvents)
            {
                // The three weather-source radio buttons act as a group, so a change to any one of
                // them runs all three handlers on the form.
                PMF.rbGALDAVIA_CheckedChanged(sender, e);
                PMF.rbLatLongTZ_CheckedChanged(sender, e);
                PMF.rbEPW_CheckedChanged(sender, e);
            }
        }

        public void btnGALDAVIA_Click(object sender, RoutedEventArgs e)
        {
            if (doEvents)
            {
                PMF.btnGALDAVIA_Click(sender, e);
            }
        }

        public void btnEPW_Click(object sender, RoutedEventArgs e)
        {
            if (doEvents)
            {
                PMF.btnEPW_Click(sender, e);
            }

        }

        /// <summary>
        /// Same three-way refresh as the GALDAVIA button, since checking EPW clears the other two
        /// without raising an event for them.
        /// </summary>
        public void rbEPW_CheckedChanged(object sender, RoutedEventArgs e)
        {
            if (doEvents)
            {
                PMF.rbGALDAVIA_CheckedChanged(sender, e);
                PMF.rbLatLongTZ_CheckedChanged(sender, e);
                PMF.rbEPW_CheckedChanged(sender, e);
            }
        }

        public void rbLatLongTZ_CheckedChanged(object sender, RoutedEventArgs e)
        {
            if (doEvents)
            {
                // Makes the same three calls as the other radio handlers, but runs the lat/long
                // handler first.
                PMF.rbLatLongTZ_CheckedChanged(sender, e);
                PMF.rbGALDAVIA_CheckedChanged(sender, e);
                PMF.rbEPW_CheckedChanged(sender, e);
            }
        }

        public void btnCancel_Click(object sender, RoutedEventArgs e)
        {
            if (doEvents)
            {
                PMF.btnCancel_Click(sender, e);
            }
        }

        public void btnImport_Click(object sender, RoutedEventArgs e)
        {
            if (doEvents)
            {
                PMF.btnImport_Click(sender, e);
            }
        }

        public void comboWeatherYear_SelectedIndexChanged(object sender, SelectionChangedEventArgs e)
        {
            if (doEvents)
            {
                // Forwarded for any selection change while doEvents is true, including one caused
                // by code setting the selection.
                PMF.comboWeatherYear_SelectedIndexChanged(sender, e);
            }
        }

        public void checkImportT3D_CheckedChanged(object sender, RoutedEventArgs e)
        {
            if (doEvents)
            {
                PMF.checkImportT3D_CheckedChanged(sender, e);
            }
        }

        public void checkImportTBD_CheckedChanged(object sender, RoutedEventArgs e)
        {
            if (doEvents)
            {
                PMF.checkImportTBD_CheckedChanged(sender, e);
            }
        }
    }
}
