// Replacement for the maker's controls library (EDSL.Controls): Wizard.WizardForm, a page-by-page wizard with Back/Next/Finish/Cancel/Help buttons.
using System;
using System.Collections.ObjectModel;
using System.Drawing;
using System.Windows.Forms;

namespace EDSL.Controls.Wizard
{
    public partial class WizardForm : UserControl
    {
        public delegate void WizardNextEventHandler(object sender, EventNextArgs e);

        /// <summary>Raised before the wizard moves forward; a Step of 0 keeps the current page.</summary>
        public event WizardNextEventHandler Next;
        /// <summary>Raised before the wizard moves back; a Step of 0 keeps the current page.</summary>
        public event WizardNextEventHandler Back;
        /// <summary>Raised when Finish is pressed.</summary>
        public event WizardNextEventHandler Finish;
        /// <summary>Raised after a page has become the current page.</summary>
        public event WizardNextEventHandler PageShown;
        public event EventHandler Help;

        private readonly Panel header = new Panel();
        private readonly Label headerTitle = new Label();
        private readonly Label headerDescription = new Label();
        private readonly Panel content = new Panel();
        private readonly Panel buttonBar = new Panel();
        internal readonly Button btnHelp = new Button();
        internal readonly Button btnBack = new Button();
        internal readonly Button btnNext = new Button();
        internal readonly Button btnFinish = new Button();
        internal readonly Button btnCancel = new Button();

        private int pageIndex = -1;
        private TWizardsButtons wizardButtons;
        private bool locked;
        private bool backLocked;
        private bool helpLocked;

        public WizardForm()
        {
            Pages = new WizardPagesCollection(this);

            header.Dock = DockStyle.Top;
            header.Height = 64;
            header.BackColor = Color.White;
            headerTitle.Dock = DockStyle.Top;
            headerTitle.Height = 24;
            headerTitle.Font = new Font(SystemFonts.DefaultFont, FontStyle.Bold);
            headerTitle.Padding = new Padding(12, 6, 0, 0);
            headerDescription.Dock = DockStyle.Fill;
            headerDescription.Padding = new Padding(24, 2, 0, 0);
            header.Controls.Add(headerDescription);
            header.Controls.Add(headerTitle);

            buttonBar.Dock = DockStyle.Bottom;
            buttonBar.Height = 47;
            int x = 8;
            foreach (var b in new[] { btnHelp, btnBack, btnNext, btnFinish, btnCancel })
            {
                b.Size = new Size(80, 26);
                b.Location = new Point(x, 11);
                x += 86;
                buttonBar.Controls.Add(b);
            }
            btnHelp.Text = "Help";
            btnBack.Text = "< Back";
            btnNext.Text = "Next >";
            btnFinish.Text = "Finish";
            btnCancel.Text = "Cancel";
            btnHelp.Click += (s, e) => PerformHelp();
            btnBack.Click += (s, e) => PerformBack();
            btnNext.Click += (s, e) => PerformNext();
            btnFinish.Click += (s, e) => PerformFinish();
            btnCancel.Click += (s, e) => PerformCancel();

            content.Dock = DockStyle.Fill;
            Controls.Add(content);
            Controls.Add(header);
            Controls.Add(buttonBar);
            Size = new Size(600, 450);
        }

        public WizardPagesCollection Pages { get; }

        /// <summary>The position of the current page in Pages. A value out of range (as a designer
        /// sets before the pages are added) is ignored.</summary>
        public int PageIndex
        {
            get { return pageIndex < 0 ? 0 : pageIndex; }
            set
            {
                if (value < 0 || value >= Pages.Count) return;
                ShowPage(value);
            }
        }

        /// <summary>The buttons offered; set anew to the page's own set each time a page is shown, unless a
        /// Next or Back handler set them for the page it moves to.</summary>
        public TWizardsButtons WizardButtons
        {
            get { return wizardButtons; }
            set { wizardButtons = value; buttonsSet++; ApplyButtons(); }
        }
        private int buttonsSet;

        public void LockControls() { locked = true; ApplyButtons(); }
        public void UnlockControls() { locked = false; ApplyButtons(); }
        public void LockBackBtn() { backLocked = true; ApplyButtons(); }
        public void LockHelpBtn() { helpLocked = true; ApplyButtons(); }

        /// <summary>Moves <paramref name="steps"/> pages on without raising Next.</summary>
        public void StepNext(int steps) { MoveTo(PageIndex + steps); }
        /// <summary>Moves <paramref name="steps"/> pages back without raising Back.</summary>
        public void StepBack(int steps) { MoveTo(PageIndex - steps); }
        /// <summary>Moves to the next page without raising Next.</summary>
        public void MoveNextStep() { MoveTo(PageIndex + 1); }

        /// <summary>What the Next button does: raises Next, then moves by the Step the handlers left; on the last
        /// page it raises Next and stays, unless that page is a finish page, where Next does nothing.</summary>
        public void PerformNext()
        {
            if (Pages.Count == 0) return;
            bool last = PageIndex >= Pages.Count - 1;
            if (last && Pages[PageIndex].FinishPage) return;
            var e = new EventNextArgs(Pages[PageIndex], 1);
            int set = buttonsSet;
            Next?.Invoke(this, e);
            if (e.Step != 0 && !last) MoveTo(PageIndex + e.Step, set != buttonsSet ? wizardButtons : (TWizardsButtons?)null);
        }

        /// <summary>What the Back button does: raises Back, then moves back by the Step the handlers left.</summary>
        public void PerformBack()
        {
            if (Pages.Count == 0 || PageIndex <= 0) return;
            var e = new EventNextArgs(Pages[PageIndex], 1);
            int set = buttonsSet;
            Back?.Invoke(this, e);
            if (e.Step != 0) MoveTo(PageIndex - e.Step, set != buttonsSet ? wizardButtons : (TWizardsButtons?)null);
        }

        public void PerformFinish()
        {
            if (Pages.Count == 0) return;
            Finish?.Invoke(this, new EventNextArgs(Pages[PageIndex], 0));
        }

        public void PerformHelp()
        {
            Help?.Invoke(this, EventArgs.Empty);
        }

        /// <summary>Cancel closes the form that holds the wizard.</summary>
        public void PerformCancel()
        {
            FindForm()?.Close();
        }

        private void MoveTo(int index, TWizardsButtons? buttons = null)
        {
            if (Pages.Count == 0) return;
            ShowPage(Math.Max(0, Math.Min(Pages.Count - 1, index)));
            if (buttons.HasValue) WizardButtons = buttons.Value;
        }

        private WizardPageBase currentPage;

        private void ShowPage(int index)
        {
            pageIndex = index;
            currentPage = Pages[index];
            for (int i = 0; i < Pages.Count; i++) Pages[i].Visible = i == index;
            var page = Pages[index];
            page.Dock = DockStyle.Fill;
            backLocked = false;
            helpLocked = false;
            wizardButtons = DefaultButtons(page, index);
            RefreshHeader(page);
            ApplyButtons();
            if (Created) PageShown?.Invoke(this, new EventNextArgs(page, 0));
        }

        private TWizardsButtons DefaultButtons(WizardPageBase page, int index)
        {
            var b = TWizardsButtons.Cancel;
            if (index > 0) b |= TWizardsButtons.Back;
            if (index < Pages.Count - 1 && !page.HideNextButton) b |= TWizardsButtons.Next;
            if (page.FinishPage || index == Pages.Count - 1) b |= TWizardsButtons.Finish;
            if (page.HelpAvailable) b |= TWizardsButtons.Popup;
            return b;
        }

        internal void RefreshHeader(WizardPageBase page)
        {
            if (Pages.Count == 0 || pageIndex < 0 || pageIndex >= Pages.Count || Pages[pageIndex] != page) return;
            header.Visible = !page.WelcomePage;
            headerTitle.Text = page.Title;
            headerDescription.Text = page.Description;
        }

        private void ApplyButtons()
        {
            var b = wizardButtons;
            btnBack.Enabled = !locked && !backLocked && (b & TWizardsButtons.Back) != 0;
            btnNext.Enabled = !locked && (b & TWizardsButtons.Next) != 0;
            btnFinish.Enabled = !locked && (b & TWizardsButtons.Finish) != 0;
            btnCancel.Enabled = !locked && (b & TWizardsButtons.Cancel) != 0;
            btnHelp.Enabled = !locked && !helpLocked && (b & TWizardsButtons.Popup) != 0;
            btnHelp.Visible = (b & TWizardsButtons.Popup) != 0;
        }

        protected override void OnCreateControl()
        {
            base.OnCreateControl();
            if (Pages.Count > 0) ShowPage(PageIndex);
        }

        internal void PageAdded(WizardPageBase page)
        {
            page.WizardPageParent = this;
            page.Visible = false;
            content.Controls.Add(page);
            if (currentPage == null) ShowPage(0);
            else pageIndex = Pages.IndexOf(currentPage);
        }

        internal void PageRemoved(WizardPageBase page, int removedAt)
        {
            if (page.Parent == content) content.Controls.Remove(page);
            if (Pages.Count == 0) { pageIndex = -1; currentPage = null; return; }
            if (page == currentPage) ShowPage(Math.Min(removedAt, Pages.Count - 1));
            else pageIndex = Pages.IndexOf(currentPage);
        }
    }
}
