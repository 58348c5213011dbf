/*
 * Checks the reflection-driven styler. The two Button stylers in this assembly are registered
 * through Styler.EnableWith. They style a TestScreen's controls when it is shown, or a single
 * button through Styler.ForceApply. Each style method appends a letter to the control's Text, so
 * the Text records which methods ran and in what order. A styled control gets the word
 * already_styled appended to its CustomTemplate, and a control that already carries it is skipped
 * on load.
 */
using System.Drawing;
using Gizmox.WebGUI.Forms;
using MilaLia.Gizmox.Style;
using Xunit;

namespace MilaLia.Gizmox.Tests
{
    /// <summary>A styler as a screen assembly writes one: a default look, and one method per template word.</summary>
    public class ButtonStyles : BaseStyle<Button>, IStyle
    {
        /// <summary>
        /// The explicit IStyle members forward to BaseStyle's Apply and ForceApply.
        /// </summary>
        void IStyle.Apply(Control c) => Apply(c);
        void IStyle.ForceApply(Control c) => ForceApply(c);

        protected override void ApplyDefaultStyles(Button c)
        {
            c.BackColor = Color.White;
            c.Text += "d";
        }

        /// <summary>
        /// This method is private and nothing in this file calls it. The template word alerta
        /// reaches it whatever its case, as the Alert button's ALERTA shows.
        /// </summary>
        private void Alerta(Button c)
        {
            c.BackColor = Color.Red;
            c.Text += "a";
        }
    }

    /// <summary>A second styler of the same control type, with its own template word.</summary>
    public class QuietButtonStyles : BaseStyle<Button>, IStyle
    {
        void IStyle.Apply(Control c) => Apply(c);
        void IStyle.ForceApply(Control c) => ForceApply(c);

        protected override void ApplyDefaultStyles(Button c) { }

        private void Discreto(Button c) => c.Text += "q";
    }

    public class TestScreen : UserControlBase
    {
        public readonly Button Plain = new Button { Name = "plain", CustomTemplate = "" };
        public readonly Button Alert = new Button { Name = "alert", CustomTemplate = "ALERTA unknown" };
        /// <summary>
        /// already_styled is the mark a styled control receives, so this button counts as done and
        /// keeps its empty Text.
        /// </summary>
        public readonly Button Styled = new Button { Name = "styled", CustomTemplate = "alerta already_styled" };
        public readonly Label Label = new Label { CustomTemplate = "alerta" };
        public readonly Panel Panel = new Panel();

        public TestScreen()
        {
            Panel.Controls.Add(Alert);
            Panel.Controls.Add(new DataGridView());
            Controls.AddRange(new System.Windows.Forms.Control[] { Plain, Styled, Label, Panel });
        }
    }

    public class StylerTests
    {
        public StylerTests()
        {
            // xUnit builds a new StylerTests for every test, so this registration runs before each
            // one.
            Styler.EnableWith(typeof(StylerTests).Assembly);
        }

        [Fact]
        public void AScreenStylesItsControlsWhenItLoads()
        {
            var screen = new TestScreen();
            using (new Screen(screen))
            {
                Assert.Equal("d", screen.Plain.Text);
                Assert.Equal(Color.White, screen.Plain.BackColor);
                // The named style runs after the default one, at any depth and whatever its case.
                Assert.Equal("da", screen.Alert.Text);
                Assert.Equal(Color.Red, screen.Alert.BackColor);
                // unknown matches no method and stays, and the mark is appended after a space.
                Assert.Equal("ALERTA unknown already_styled", screen.Alert.CustomTemplate);
                // Marked controls are left alone, and so are controls of other types.
                Assert.Equal("", screen.Styled.Text);
                Assert.Equal("", screen.Label.Text);
            }
        }

        [Fact]
        public void ForceApplyStylesAgainButMarksOnce()
        {
            var button = new Button { CustomTemplate = "alerta" };
            Styler.ForceApply(button);
            Styler.ForceApply(button);
            // ForceApply ignores the mark: two calls give d and then a, twice, making dada, yet
            // the mark is appended only once.
            Assert.Equal("dada", button.Text);
            Assert.Equal("alerta already_styled", button.CustomTemplate);

            var quiet = new Button { CustomTemplate = "discreto" };
            Styler.ForceApply(quiet);
            // Both Button stylers run. ButtonStyles adds its default d even though it has no
            // discreto method, then QuietButtonStyles adds q and nothing from its empty default.
            Assert.Equal("dq", quiet.Text);
        }

        [Fact]
        public void ListStylersNamesEachStyleMethod()
        {
            var list = Styler.ListStylers();
            Assert.Contains("MilaLia.Gizmox.Tests.ButtonStyles.Alerta", list);
            // Each name joins namespace, type and method with dots, and the default method is
            // listed along with the template ones.
            Assert.Contains("MilaLia.Gizmox.Tests.ButtonStyles.ApplyDefaultStyles", list);
        }
    }
}
