using System;
using QuaroBex;

namespace CoverageExample
{
    /// <summary>
    /// Starts coverage data collection, runs a little work with lineVisit markers, and stops it,
    /// through QuaroBex's public API.
    /// </summary>
    static class Program
    {
        static int Main(string[] args)
        {
            int n = args.Length > 0 ? int.Parse(args[0]) : 10;
            dnCoverageValidator.startDataCollection();
            long sum = 0;
            for (int i = 1; i <= n; i++)
            {
                dnCoverageValidator.lineVisit();
                sum += i;
            }
            dnCoverageValidator.stopDataCollection();
            Console.WriteLine("sum of 1..{0} = {1}", n, sum);
            return 0;
        }
    }
}
