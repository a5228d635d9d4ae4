/*
 * Describes the tooltip for one docked content element and builds the WPF ToolTip for it on
 * demand. Title and content are set at construction; ToolTipObject stacks a bold title, the
 * content text, a silver divider and a help icon with an F1 hint in a vertical StackPanel.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Media;
using System.Windows.Media.Imaging;

namespace TasGenOpt.TabControls.ToolTips
{
    internal class ToolTipEntry
    {
        /// <summary>
        /// Key ToolTipManager uses to match this entry to a layout content id.
        /// </summary>
        public string AssociatedContentID { get; set; }
        public string Title { get; set; }
        public string Content { get; set; }
        public string Footer { get; set; }

        public ToolTipEntry(string AssociatedID, string title, string content)
        {
            AssociatedContentID = AssociatedID;
            Title = title;
            Content = content;
        }

        /// <summary>
        /// Each read creates a new ToolTip and new child controls, so every caller gets its own
        /// instance.
        /// </summary>
        public ToolTip ToolTipObject
        {
            get
            {
                StackPanel sp = new StackPanel();

                TextBlock tbTitle = new TextBlock();
                tbTitle.FontWeight = System.Windows.FontWeights.Bold;
                tbTitle.FontSize = 14;
                tbTitle.Text = Title;
                tbTitle.Margin = new Thickness(0, 0, 0, 5);

                TextBlock tbContent = new TextBlock();
                tbContent.Text = Content;

                // A border with only its top edge drawn forms the divider line between the text
                // and the help hint.
                Border break1 = new Border();
                break1.BorderBrush = new SolidColorBrush(Colors.Silver);
                break1.BorderThickness = new Thickness(0,1,0,0);
                break1.Margin = new Thickness(0, 8, 0, 8);

                WrapPanel wp = new WrapPanel();
                wp.Orientation = Orientation.Horizontal;

                // Loads help.png from the application's Resources through a pack URI.
                var helpIcon = new BitmapImage(new Uri("pack://application:,,,/Resources/help.png"));

                Image i = new Image();
                i.Source = helpIcon;

                TextBlock tbHelpText = new TextBlock();
                tbHelpText.FontStyle = System.Windows.FontStyles.Italic;
                tbHelpText.Text = "Press F1 for more help";

                wp.Children.Add(i);
                wp.Children.Add(tbHelpText);

                sp.Children.Add(tbTitle);
                sp.Children.Add(tbContent);
                sp.Children.Add(break1);
                sp.Children.Add(wp);

                return new ToolTip() { Content = sp };
            }
        }

   
    }
}
