// Stand-in for TaskBarEx's FrmProgressBar (the desktop host's progress window form): the same range, position and
// texts as ProgrBar, which it takes them from.
namespace TaskBarEx
{
    public class FrmProgressBar : TaskBar.ProgrBar
    {
    }
}
