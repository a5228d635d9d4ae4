using System.Collections.Generic;
using System.Windows.Forms;
using EDSL.Controls.Wizard;
using Xunit;

namespace EDSL.Controls.Tests
{
    public class WizardTests
    {
        /// <summary>A wizard built the way the callers' designers build theirs: welcome, pages, final page.</summary>
        private static (Form form, WizardForm wizard, WizardPageBase[] pages) MakeWizard()
        {
            var form = new Form();
            var wizard = new WizardForm { Dock = DockStyle.Fill, PageIndex = 3 };
            var welcome = new WizardWelcomePage { Title = "Welcome", Description2 = "Guide" };
            var p1 = new WizardPageBase { Title = "One" };
            var p2 = new WizardPageBase { Title = "Two" };
            var p3 = new WizardPageBase { Title = "Three" };
            var final = new WizardFinalPage { Title = "Finish", WelcomePage = true };
            wizard.Pages.AddRange(new[] { welcome, p1, p2, p3, (WizardPageBase)final });
            form.Controls.Add(wizard);
            return (form, wizard, new[] { welcome, p1, p2, p3, (WizardPageBase)final });
        }

        [Fact]
        public void NextAndBackMoveByTheStepTheHandlersLeave()
        {
            var (form, wizard, pages) = MakeWizard();
            var shown = new List<string>();
            wizard.PageShown += (s, e) => shown.Add(e.CurrentPage.Title);
            bool valid = false;
            wizard.Next += (s, e) =>
            {
                // the callers' pattern: validate the page being left, Step 0 stays, Step 2 skips one
                if (e.CurrentPage == pages[1] && !valid) e.Step = 0;
                if (e.CurrentPage == pages[1] && valid) e.Step = 2;
            };
            form.Show();
            Assert.Equal(0, wizard.PageIndex); // the designer's PageIndex, set before the pages, is not kept
            Assert.Equal(new[] { "Welcome" }, shown.ToArray());

            wizard.PerformNext();
            Assert.Equal(1, wizard.PageIndex);
            wizard.PerformNext();
            Assert.Equal(1, wizard.PageIndex);
            valid = true;
            wizard.PerformNext();
            Assert.Equal(3, wizard.PageIndex);
            Assert.True(pages[3].Visible);
            Assert.False(pages[1].Visible);

            wizard.Back += (s, e) => { if (e.CurrentPage == pages[3]) e.Step = 2; };
            wizard.PerformBack();
            Assert.Equal(1, wizard.PageIndex);
            Assert.Equal(new[] { "Welcome", "One", "Three", "One" }, shown.ToArray());
            form.Dispose();
        }

        [Fact]
        public void ButtonsFollowThePageUntilTheCallerSetsThem()
        {
            var (form, wizard, pages) = MakeWizard();
            form.Show();
            var buttons = wizard.WizardButtons;
            Assert.Equal(WizardForm.TWizardsButtons.Next | WizardForm.TWizardsButtons.Cancel, buttons);
            Assert.False(wizard.btnBack.Enabled);
            Assert.False(wizard.btnFinish.Enabled);

            wizard.PageIndex = 4;
            Assert.True(wizard.btnFinish.Enabled);
            Assert.False(wizard.btnNext.Enabled);
            Assert.True(wizard.btnBack.Enabled);

            wizard.WizardButtons = (WizardForm.TWizardsButtons)2;
            Assert.True(wizard.btnNext.Enabled);
            Assert.False(wizard.btnBack.Enabled);
            wizard.LockControls();
            Assert.False(wizard.btnNext.Enabled);
            wizard.UnlockControls();
            Assert.True(wizard.btnNext.Enabled);

            bool finished = false;
            wizard.Finish += (s, e) => finished = e.CurrentPage == pages[4];
            wizard.PerformFinish();
            Assert.True(finished);
            form.Dispose();
        }

        [Fact]
        public void AddedPagesGoWhereTheirIndexSaysAndRemovedPagesLeaveTheFlow()
        {
            var (form, wizard, pages) = MakeWizard();
            var extra = new WizardPageBase { Title = "Extra" };
            // the callers' pattern: Index = Count - 2 puts the page before the last two
            extra.Index = wizard.Pages.Count - 2;
            wizard.Pages.Add(extra);
            Assert.Same(extra, wizard.Pages[3]);
            Assert.Equal(5, pages[4].Index);

            wizard.Pages.Remove(pages[2]);
            wizard.Pages.Remove(pages[3]);
            Assert.Equal(new[] { "Welcome", "One", "Extra", "Finish" }, new List<WizardPageBase>(wizard.Pages).ConvertAll(p => p.Title).ToArray());
            Assert.Equal(3, pages[4].Index);
            form.Dispose();
        }
    }
}
