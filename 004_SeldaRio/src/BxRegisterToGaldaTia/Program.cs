namespace BxRegisterToGaldaTia
{
    /// <summary>
    /// Start of the program: the entry method of class Main is named h(), as C# allows no method Main in a
    /// class named Main.
    /// </summary>
    internal static class Program
    {
        [System.STAThread]
        public static void Main()
        {
            BxRegisterToGaldaTia.Main.h();
        }
    }
}
