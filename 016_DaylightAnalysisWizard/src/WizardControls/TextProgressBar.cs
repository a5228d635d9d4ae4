/*
 * Draws a progress bar with text centred over it and paints every part itself: the track, a filled
 * chunk sized by Value over Maximum, then either the percentage or CustomText.
 */
using System;
using System.Drawing;
using System.Drawing.Text;
using System.Windows.Forms;


namespace DaylightAnalysisWizard.WizardControls
{
    class TextProgressBar : ProgressBar
    {

        public ProgressBarDisplayText DisplayStyle { get; set; }
        public string CustomText { get; set; }

        public TextProgressBar()
        {
            // UserPaint with AllPaintingInWmPaint sends all drawing through OnPaint, so the text
            // is drawn on top of the bar.
            this.SetStyle(ControlStyles.UserPaint | ControlStyles.AllPaintingInWmPaint, true);
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            Rectangle rect = this.ClientRectangle;
            Graphics g = e.Graphics;

            if (ProgressBarRenderer.IsSupported) ProgressBarRenderer.DrawHorizontalBar(g, rect); else ControlPaint.DrawBorder3D(g, rect, Border3DStyle.SunkenOuter);
            // Shrinking by 3 pixels on each side keeps the chunks inside the drawn border.
            rect.Inflate(-3, -3);

            if (Value > 0)
            {
                // For example, with Value 50, Maximum 100 and an inner width of 194 pixels, the
                // chunk is 97 pixels wide.
                Rectangle clip = new Rectangle(rect.X, rect.Y, (int)Math.Round(((float)Value / Maximum) * rect.Width), rect.Height);
                if (ProgressBarRenderer.IsSupported) ProgressBarRenderer.DrawHorizontalChunks(g, clip); else g.FillRectangle(SystemBrushes.Highlight, clip);
            }

            string text = DisplayStyle == ProgressBarDisplayText.Percentage ? Value.ToString() + "%" : this.CustomText;

            using (Font f = new Font("Microsoft Sans Serif", 8, FontStyle.Regular))
            {
                SizeF len = g.MeasureString(text, f);
                // The text is centred on the whole control, not on the inset rectangle.
                Point location = new Point(Convert.ToInt32((this.Width / 2) - len.Width / 2), Convert.ToInt32((this.Height / 2) - len.Height / 2)); ;
                g.DrawString(text, f, Brushes.Black, location);
            }

        }
    }
}
