// Replacement for the maker's controls library (EDSL.Controls): Wizard.WizardWelcomePage, the opening page with a picture, a title and a text.
using System.Drawing;
using System.Windows.Forms;

namespace EDSL.Controls.Wizard
{
    public class WizardWelcomePage : WizardPageBase
    {
        private readonly PictureBox picture = new PictureBox();
        private readonly Label titleLabel = new Label();
        private readonly Label textLabel = new Label();

        public WizardWelcomePage()
        {
            WelcomePage = true;
            picture.Dock = DockStyle.Left;
            picture.Width = 164;
            picture.SizeMode = PictureBoxSizeMode.StretchImage;
            titleLabel.Dock = DockStyle.Top;
            titleLabel.Height = 64;
            titleLabel.Font = new Font(SystemFonts.DefaultFont.FontFamily, 14f, FontStyle.Bold);
            titleLabel.Padding = new Padding(12, 12, 12, 0);
            textLabel.Dock = DockStyle.Fill;
            textLabel.Padding = new Padding(12);
            Controls.Add(textLabel);
            Controls.Add(titleLabel);
            Controls.Add(picture);
        }

        /// <summary>The body text under the title.</summary>
        public string Description2
        {
            get { return textLabel.Text; }
            set { textLabel.Text = value; }
        }

        /// <summary>The picture down the left side.</summary>
        public Image HeaderImage
        {
            get { return picture.Image; }
            set { picture.Image = value; }
        }

        /// <summary>Set by a caller that has the page skipped once seen.</summary>
        public bool DontShow { get; set; }

        protected override void OnTextsChanged()
        {
            titleLabel.Text = Title;
            base.OnTextsChanged();
        }
    }
}
