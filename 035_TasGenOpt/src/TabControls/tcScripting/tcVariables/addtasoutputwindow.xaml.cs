/*
 * Dialog window that closes when Enter is pressed. Callers read InputText after ShowDialog
 * returns, and it stays null unless something in the window assigns it.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace TasGenOpt.TabControls.tcScripting.tcVariables
{
    /// <summary>
    /// Interaction logic for AddTasOutputWindow.xaml
    /// </summary>
    public partial class AddTasOutputWindow : Window
    {
        public String InputText { get; set; }

        public AddTasOutputWindow()
        {
            InitializeComponent();
        }

        void KeyDownEventHandler(object sender, KeyEventArgs e)
        {
            if (e.Key == Key.Enter)
            {
                this.Close();
            }
        }
    }
}
