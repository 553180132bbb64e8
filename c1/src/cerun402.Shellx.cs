namespace c1
{
    partial class cerun402
    {
        public static object Shellx(string Dateiname, string optionx)
        {
            // CreateProcess returns at once without waiting for the started program. A result of 0
            // means it did not start.
            try
            {
                return cerun402.CreateProcess(ref Dateiname, ref optionx, 0, 0, 0, 0, 0, 0, 0, 0);
            }
            catch
            {
                return 0;
            }
        }
    }
}
