using System;
using System.Globalization;
using UtilitiesLibrary;

namespace UtilitiesExample
{
    /// <summary>
    /// Builds a few controller frames and prints them. Arguments, if given, are the five filter
    /// coefficients of the write frame.
    /// </summary>
    internal static class Program
    {
        private static void Main(string[] args)
        {
            var commands = new ControllerCommands();
            double[] coefficients = { 0.5, -0.25, 1.0, 0.125, -0.0625 };
            for (int i = 0; i < args.Length && i < coefficients.Length; i++)
                coefficients[i] = double.Parse(args[i], CultureInfo.InvariantCulture);
            Console.WriteLine("Power up:     " + commands.SystemPowerUp);
            Console.WriteLine("Filter write: " + commands.sysWrite(true, false, 1, coefficients));
            Console.WriteLine("Power down:   " + commands.SystemPowerDown);
        }
    }
}
