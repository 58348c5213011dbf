// Stand-in for TaskBarEx's FrmProgressBar (the progress window of the desktop host, beside TaskBar's ProgrBar): keeps the range, the position and the texts reported to it.
namespace TaskBarEx
{
    public class FrmProgressBar
    {
        public int Minimum { get; private set; }
        public int Maximum { get; private set; } = 100;
        public int Value { get; private set; }
        public string Titulo { get; private set; } = "";
        public string Texto { get; private set; } = "";

        /// <summary>Sets the range and puts the position at its start.</summary>
        public void SetMinMaxProgressBar(int minimum, int maximum)
        {
            Minimum = minimum;
            Maximum = maximum < minimum ? minimum : maximum;
            Value = Minimum;
        }

        /// <summary>Moves the position (kept within the range) and shows the texts.</summary>
        public void ReportProgress(int value, string titulo, string texto)
        {
            Value = value < Minimum ? Minimum : value > Maximum ? Maximum : value;
            Titulo = titulo ?? "";
            Texto = texto ?? "";
        }
    }
}
