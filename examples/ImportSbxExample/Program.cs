using System;
using System.Windows.Forms;

namespace ImportSbxExample
{
    /// <summary>
    /// Imports the .sbx file named on the command line through Import_SBX, handing it over as a
    /// caller does (a DataObject holding a String() whose first element is the path), and prints
    /// each object that SBX_ImportedObject raises and the SBX_ConfirmImport result.
    /// </summary>
    static class Program
    {
        [STAThread]
        static int Main(string[] args)
        {
            if (args.Length != 1)
            {
                Console.WriteLine("usage: ImportSbxExample.exe FILE.sbx");
                return 2;
            }
            var importer = new Import_SBX.Import_SBX();
            int count = 0;
            importer.SBX_ImportedObject += data =>
            {
                var fields = (string[])data.GetData(typeof(string[]).ToString());
                count++;
                Console.WriteLine("object {0}: type={1} guid={2} subtype={3} modifier={4} layer={5} name={6} points={7}",
                    count, fields[0], fields[1], fields[2], fields[3], fields[4], fields[5], fields[6]);
                for (int i = 7; i < fields.Length; i++)
                    Console.WriteLine("  point {0}: {1}", i - 6, fields[i]);
            };
            importer.SBX_ConfirmImport += confirmed => Console.WriteLine("confirm import: {0}", confirmed);
            importer.SBX_Import(new DataObject(new[] { args[0] }));
            return 0;
        }
    }
}
