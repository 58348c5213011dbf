/*
 * Drives UserControlBase's asynchronous task through TaskScreen, which exposes the protected start
 * and finish calls. After StartAsyncTask the progress popup stays open until
 * SetAsyncTaskAsFinished is called. Then the follow-up runs once and the popup closes.
 */
using System;
using System.Diagnostics;
using System.Linq;
using System.Threading;
using Xunit;
using SWF = System.Windows.Forms;

namespace MilaLia.Gizmox.Tests
{
    public class TaskScreen : UserControlBase
    {
        public void Run(Action task, Action followUp) => StartAsyncTask(task, followUp);

        public void Finish() => SetAsyncTaskAsFinished();
    }

    public class UserControlBaseTests
    {
        private static bool PopupOpen() => SWF.Application.OpenForms.OfType<ProgressPopup>().Any();

        [Fact]
        public void AnAsyncTaskShowsTheProgressUntilItSaysItHasFinished()
        {
            var screen = new TaskScreen();
            using (new Screen(screen))
            {
                var ran = new ManualResetEventSlim();
                var followUps = 0;
                screen.Run(() => ran.Set(), () => followUps++);
                // Wait returns false if the task has not signalled within 5 s.
                Assert.True(ran.Wait(5000));
                Assert.True(PopupOpen());

                // The timer polls every 5 seconds: nothing follows until the task reports its end.
                var clock = Stopwatch.StartNew();
                // Pumping messages for 6 s lets at least one poll fire before the checks.
                while (clock.ElapsedMilliseconds < 6000) { SWF.Application.DoEvents(); Thread.Sleep(20); }
                Assert.Equal(0, followUps);
                Assert.True(PopupOpen());

                screen.Finish();
                clock.Restart();
                // The loop stops as soon as the follow-up has run, or after 6 s.
                while (followUps == 0 && clock.ElapsedMilliseconds < 6000) { SWF.Application.DoEvents(); Thread.Sleep(20); }
                Assert.Equal(1, followUps);
                Assert.False(PopupOpen());
                Assert.NotEqual("", screen.SessionId);
            }
        }
    }
}
