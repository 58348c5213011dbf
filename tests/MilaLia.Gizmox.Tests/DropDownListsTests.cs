/*
 * Checks combo box bindings and a guard for change handlers. The bindings tested are an enum shown
 * by its Description texts, a yes/no pair of booleans, and a list bound through property-selecting
 * expressions. The guard tells a handler when the selected value has not really changed. Each test
 * binds a fresh combo inside Screen before reading text and value.
 */
using System.Collections.Generic;
using System.ComponentModel;
using Gizmox.WebGUI.Forms;
using MilaLia.Gizmox.Extensions;
using Xunit;

namespace MilaLia.Gizmox.Tests
{
    public class DropDownListsTests
    {
        public enum Turno
        {
            /// <summary>
            /// The Description attribute gives the text shown, while Tarde has none and shows its
            /// own name.
            /// </summary>
            [Description("Manhã")] Manha = 1,
            Tarde = 2
        }

        public class Sala
        {
            public string Codigo { get; set; }
            public string Nome { get; set; }
        }

        [Fact]
        public void BindToEnumShowsTheDescriptionsAndSelectsTheNumbers()
        {
            var combo = new ComboBox();
            using (new Screen(combo))
            {
                combo.BindToEnum<Turno>();
                Assert.Equal(2, combo.Items.Count);
                combo.SelectedIndex = 0;
                Assert.Equal("Manhã", combo.Text);
                // The selected value is the enum's number, not the member.
                Assert.Equal(1, combo.SelectedValue);
                combo.SelectedValue = 2;
                Assert.Equal("Tarde", combo.Text);
            }
        }

        [Fact]
        public void BindToSimNaoGivesSimTrueAndNaoFalse()
        {
            var combo = new ComboBox();
            using (new Screen(combo))
            {
                combo.BindToSimNao();
                combo.SelectedIndex = 0;
                Assert.Equal("Sim", combo.Text);
                // The yes item comes first with true, and the no item second with false.
                Assert.Equal(true, combo.SelectedValue);
                combo.SelectedIndex = 1;
                Assert.Equal("Não", combo.Text);
                Assert.Equal(false, combo.SelectedValue);
            }
        }

        [Fact]
        public void BindToUsesThePropertiesNamedByTheExpressions()
        {
            var combo = new ComboBox();
            var salas = new List<Sala> { new Sala { Codigo = "s1", Nome = "Sala 1" }, new Sala { Codigo = "s2", Nome = "Sala 2" } };
            using (new Screen(combo))
            {
                // Each expression picks a property, and that property's name becomes DisplayMember
                // or ValueMember.
                combo.BindTo(salas, s => s.Nome, s => s.Codigo);
                Assert.Equal("Nome", combo.DisplayMember);
                Assert.Equal("Codigo", combo.ValueMember);
                combo.SelectedIndex = 1;
                Assert.Equal("Sala 2", combo.Text);
                Assert.Equal("s2", combo.SelectedValue);
            }
        }

        [Fact]
        public void SkipSelectedValueChangedSkipsTheSameValueSeenBefore()
        {
            var combo = new ComboBox();
            var salas = new List<Sala> { new Sala { Codigo = "s1", Nome = "Sala 1" }, new Sala { Codigo = "s2", Nome = "Sala 2" } };
            using (new Screen(combo))
            {
                combo.BindTo(salas, s => s.Nome, s => s.Codigo);
                combo.SelectedIndex = -1;
                // With nothing selected, the guard says to skip.
                Assert.True(combo.SkipSelectedValueChanged<string>());
                combo.SelectedIndex = 0;
                // A value seen for the first time is not skipped and is kept in Tag. Asking again
                // with the same value skips.
                Assert.False(combo.SkipSelectedValueChanged<string>());
                Assert.True(combo.SkipSelectedValueChanged<string>());
                combo.SelectedIndex = 1;
                // For the int call the string value is skipped. The string call after it still
                // reports s2 as new and stores it in Tag.
                Assert.True(combo.SkipSelectedValueChanged<int>());
                Assert.False(combo.SkipSelectedValueChanged<string>());
                Assert.Equal("s2", combo.Tag);
            }
        }
    }
}
