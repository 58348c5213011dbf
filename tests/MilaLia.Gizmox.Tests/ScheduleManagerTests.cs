/*
 * Checks the week planner control through a subclass, Planner, which keeps messages instead of
 * showing them and reaches its calendar, menu items and buttons by field name. Each test gets a
 * fresh planner shown for the test's lifetime and limited to one school year, with every reported
 * week change appended to weeks. Add places a one-hour class on a day counted from the current
 * Monday. The tests cover week navigation and its limits, date limits, event clicks and menus,
 * swapping two classes through the context menu, read-only mode and the add buttons.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Gizmox.WebGUI.Forms;
using Xunit;

namespace MilaLia.Gizmox.Tests
{
    /// <summary>A host screen's planner: it shows messages by keeping them.</summary>
    public class Planner : ScheduleManager
    {
        /// <summary>
        /// Messages stay in order, so tests compare the whole list.
        /// </summary>
        public readonly List<string> Messages = new List<string>();

        /// <summary>
        /// Each message the planner would display is kept here for the tests to read.
        /// </summary>
        public override void DisplayMessage(string msg) => Messages.Add(msg);

        public ScheduleBox Box => Screen.Field<ScheduleBox>(this, "calendario");

        public MenuItem Item(string name) => Screen.Field<MenuItem>(this, name);

        /// <summary>
        /// Clicks a named button as a user would, running its handlers.
        /// </summary>
        public void Press(string button) => Screen.Field<Button>(this, button).PerformClick();
    }

    public class ScheduleManagerTests : IDisposable
    {
        // A school year from Monday 2 September 2024 to Friday 27 June 2025.
        private static readonly DateTime YearStart = new DateTime(2024, 9, 2);
        private static readonly DateTime YearEnd = new DateTime(2025, 6, 27);

        private readonly Planner planner = new Planner();
        /// <summary>
        /// Shown in the constructor and disposed after each test.
        /// </summary>
        private readonly Screen screen;
        private readonly List<DateTime> weeks = new List<DateTime>();

        public ScheduleManagerTests()
        {
            screen = new Screen(planner);
            planner.SetDataInicial(YearStart);
            planner.SetDataFinal(YearEnd);
            // Every week change the planner reports is appended to weeks.
            planner.SetHandlerWeekChanged(weeks.Add);
        }

        public void Dispose() => screen.Dispose();

        /// <summary>
        /// Day 0 is Monday of the shown week, and the class lasts one hour from the given hour.
        /// </summary>
        private ScheduleBoxEvent Add(string subject, int day, int hour) =>
            planner.AddEvent(subject, planner.GetMonday().AddDays(day).AddHours(hour), planner.GetMonday().AddDays(day).AddHours(hour + 1));

        [Fact]
        public void AWeekShowsItsEventsAndHandsClicksToTheHost()
        {
            // A Thursday is given, and the planner moves to that week's Monday, 7 October.
            planner.SetMonday(new DateTime(2024, 10, 10));
            var clicked = new List<string>();
            planner.SetHandlerToEventClick(e => clicked.Add("click " + e.Subject));
            planner.SetHandlerToEventDoubleClick(e => clicked.Add("open " + e.Subject));

            // The last argument becomes the event's Tag.
            var maths = planner.AddEvent("Maths", new DateTime(2024, 10, 7, 9, 0, 0), new DateTime(2024, 10, 7, 10, 0, 0), 42);
            planner.Box.PerformEventClick(maths);
            planner.Box.PerformEventDoubleClick(maths);

            Assert.Equal(new DateTime(2024, 10, 7), planner.GetMonday());
            Assert.Equal(new DateTime(2024, 10, 12), planner.GetSaturday());
            // The calendar starts on the Monday, and GetSaturday is five days later.
            Assert.Equal(new DateTime(2024, 10, 7), planner.Box.FirstDate);
            // The end is kept one second inside its last slot.
            Assert.Equal(new DateTime(2024, 10, 7, 9, 59, 59), maths.End);
            Assert.Equal(42, maths.Tag);
            // Events get a context menu unless the planner is read-only, as a later test shows.
            Assert.NotNull(maths.ContextMenu);
            Assert.Equal(new[] { "click Maths", "open Maths" }, clicked);

            // CleanEvents empties the calendar's event list.
            planner.CleanEvents();
            Assert.Empty(planner.Box.Events);
        }

        [Fact]
        public void TheWeekButtonsStopOnlyAtAWeekWhollyOutsideTheYear()
        {
            // The last week holds 23 to 28 June: 28 June is outside, the rest inside.
            planner.SetMonday(new DateTime(2025, 6, 16));
            // From 16 June, the next week of 23 June is accepted and reported once, because most
            // of it lies inside the year.
            planner.Press("btnWeekAfter");
            Assert.Equal(new[] { new DateTime(2025, 6, 23) }, weeks);

            planner.SetMonday(new DateTime(2025, 6, 23));
            // From 23 June the next week starts on 30 June and lies wholly outside. No week is
            // reported and the limit message is shown.
            planner.Press("btnWeekAfter");
            Assert.Single(weeks);
            Assert.Equal(new[] { "Has alcanzado el límite máximo." }, planner.Messages);

            planner.SetMonday(YearStart);
            // Nothing of the year lies before its first week, so this move is refused with a
            // second message.
            planner.Press("btnWeekBefore");
            Assert.Single(weeks);
            Assert.Equal(2, planner.Messages.Count);
        }

        [Fact]
        public void TheLimitsCompareDatesOnlyBothIncluded()
        {
            // Times are ignored, so 23:00 on either limit day is still inside.
            Assert.False(planner.DataForaDosLimites(YearStart.AddHours(23)));
            Assert.False(planner.DataForaDosLimites(YearEnd.AddHours(23)));
            Assert.True(planner.DataForaDosLimites(YearStart.AddDays(-1)));
            Assert.True(planner.DataForaDosLimites(YearEnd.AddDays(1)));

            // A date outside the limits is refused with a message giving both limits as
            // day-month-year, and no week change follows.
            planner.TrySetChoosenData(new DateTime(2025, 7, 1));
            Assert.Empty(weeks);
            Assert.Equal(new[] { "La fecha seleccionada debe estar entre 02-09-2024 e 27-06-2025." }, planner.Messages);
            planner.TrySetChoosenData(new DateTime(2025, 1, 8));
            // A valid date is reported as given, a Wednesday, not as its Monday.
            Assert.Equal(new[] { new DateTime(2025, 1, 8) }, weeks);
        }

        [Fact]
        public void ASwapTradesTheTimesOfTwoClassesAndPutsTheMenusBack()
        {
            planner.SetMonday(new DateTime(2024, 10, 7));
            var maths = Add("Maths", 0, 9);
            var art = Add("Art", 2, 11);
            var swaps = new List<string>();
            // The callback sees both classes with their times from before the swap; after it the
            // start times are traded.
            planner.AllowDragDrop(true, true, (from, to) => swaps.Add(from.Subject + " " + from.Start.Hour + " > " + to.Subject + " " + to.Start.Hour));
            // The source's usual menu is kept so the test can check that it is handed back to the
            // other classes afterward.
            var menu = maths.ContextMenu;

            // Choosing the source keeps its own menu but gives the other classes a different menu,
            // from which the target is chosen.
            planner.Box.PerformMenuClick(planner.Item("cmSource"), maths);
            Assert.Same(menu, maths.ContextMenu);
            Assert.NotSame(menu, art.ContextMenu);
            // Choosing the target runs the swap, trades the start times and puts the usual menu
            // back on the other classes.
            planner.Box.PerformMenuClick(planner.Item("cmTarget"), art);

            Assert.Equal(new[] { "Maths 9 > Art 11" }, swaps);
            Assert.Equal(new DateTime(2024, 10, 9, 11, 0, 0), maths.Start);
            Assert.Equal(new DateTime(2024, 10, 7, 9, 0, 0), art.Start);
            Assert.Same(menu, art.ContextMenu);
        }

        [Fact]
        public void ASwapNeedsTwoClassesAndAnyOtherChoiceCancelsIt()
        {
            planner.SetMonday(new DateTime(2024, 10, 7));
            planner.AllowDragDrop(true);
            var maths = Add("Maths", 0, 9);
            planner.Box.PerformMenuClick(planner.Item("cmSource"), maths);
            // With only one class in the week there is nothing to swap with, and the message says
            // so.
            Assert.Equal(new[] { "No hay clases esta semana a cambio." }, planner.Messages);

            var art = Add("Art", 2, 11);
            var menu = art.ContextMenu;
            var details = new List<string>();
            planner.SetHandlerToMenuClickDetails(e => details.Add(e.Subject));
            // Choosing the source twice and then another item cancels the swap. The details still
            // reach the host, the other class gets its usual menu back and no time changes.
            planner.Box.PerformMenuClick(planner.Item("cmSource"), maths);
            planner.Box.PerformMenuClick(planner.Item("cmSource"), maths);
            planner.Box.PerformMenuClick(planner.Item("cmDetalhes"), maths);
            Assert.Equal(new[] { "Maths" }, details);
            Assert.Same(menu, art.ContextMenu);
            Assert.Equal(new DateTime(2024, 10, 7, 9, 0, 0), maths.Start);
        }

        [Fact]
        public void SwapsAllowedBeforeThePlannerIsShownStayAllowed()
        {
            var early = new Planner();
            var swaps = new List<string>();
            // Permission is given before the planner is shown. It must survive the showing, so the
            // source item stays visible and the swap runs.
            early.AllowDragDrop(true, false, (from, to) => swaps.Add(from.Subject + " > " + to.Subject));
            using (new Screen(early))
            {
                early.SetDataInicial(YearStart);
                early.SetDataFinal(YearEnd);
                early.SetMonday(new DateTime(2024, 10, 7));
                var maths = early.AddEvent("Maths", new DateTime(2024, 10, 7, 9, 0, 0), new DateTime(2024, 10, 7, 10, 0, 0));
                var art = early.AddEvent("Art", new DateTime(2024, 10, 9, 11, 0, 0), new DateTime(2024, 10, 9, 12, 0, 0));
                early.Box.PerformMenuClick(early.Item("cmSource"), maths);
                early.Box.PerformMenuClick(early.Item("cmTarget"), art);

                Assert.True(early.Item("cmSource").Visible);
                Assert.Equal(new[] { "Maths > Art" }, swaps);
            }
        }

        [Fact]
        public void ASwapIsRefusedUntilTheHostAllowsIt()
        {
            planner.SetMonday(new DateTime(2024, 10, 7));
            var maths = Add("Maths", 0, 9);
            var art = Add("Art", 2, 11);
            var menu = art.ContextMenu;
            // Without AllowDragDrop the source item is hidden, and choosing it changes no menu.
            planner.Box.PerformMenuClick(planner.Item("cmSource"), maths);
            Assert.Same(menu, art.ContextMenu);
            Assert.False(planner.Item("cmSource").Visible);
        }

        [Fact]
        public void ReadOnlyRefusesDeletesAndGivesNewClassesNoMenu()
        {
            planner.SetMonday(new DateTime(2024, 10, 7));
            var deleted = new List<string>();
            var other = new List<string>();
            planner.SetHandlerToMenuClickDelete(e => deleted.Add(e.Subject));
            planner.SetHandlerToMenuClick(e => other.Add(e.Subject));
            var maths = Add("Maths", 0, 9);
            // Delete goes to its own handler, and any other menu item goes to the general one.
            planner.Box.PerformMenuClick(planner.Item("cmEliminar"), maths);
            planner.Box.PerformMenuClick(new MenuItem { Text = "Outro" }, maths);
            Assert.Equal(new[] { "Maths" }, deleted);
            Assert.Equal(new[] { "Maths" }, other);

            // Read-only blocks deletes, gives later classes no menu and hides the add button,
            // while the week buttons stay visible.
            planner.SetReadOnly(allowEventDoubleClick: true);
            planner.Box.PerformMenuClick(planner.Item("cmEliminar"), maths);
            Assert.Single(deleted);
            Assert.Null(Add("Art", 2, 11).ContextMenu);
            Assert.False(Screen.Field<Button>(planner, "btnAdd").Visible);
            Assert.True(Screen.Field<Button>(planner, "btnWeekAfter").Visible);
        }

        [Fact]
        public void TheAddButtonsHandTheirDayToTheHost()
        {
            var days = new List<DateTime>();
            planner.SetHandlerToAddButton(days.Add);
            planner.SetMonday(new DateTime(2024, 10, 10));
            // Each day's add button hands over its own date, here Wednesday 9 October, while the
            // general add button hands over the Monday.
            planner.Press("btnAddEventoQuarta");
            planner.Press("btnAdd");
            Assert.Equal(new[] { new DateTime(2024, 10, 9), new DateTime(2024, 10, 7) }, days);
        }
    }
}
