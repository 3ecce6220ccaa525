using System;
using System.Globalization;
using System.Windows.Forms;
using WelnoVex.AirportDesignEditor.Helpers;

namespace WelnoVex.AirportDesignEditor
{
    /// <summary>The program-level tools: options, import, commands help, send log, update check and the project file association.</summary>
    public partial class MainEditor
    {
        partial void InitializeTools()
        {
            AddProgramToolMenus();
        }

        /// <summary>Settings: Options and Import; Help: Commands, Send Log, Check for Updates and the last exception recorded.</summary>
        private void AddProgramToolMenus()
        {
            ToolStripMenuItem settings = Menu("&Settings");
            settings.DropDownItems.Add("&Options...", null, (s, e) => ShowOptions());
            settings.DropDownItems.Add("&Import Settings and Data...", null, (s, e) => { ShowTool(new ImportSettingsAndData()); StartUp.ApplySettings(); });
            ToolStripMenuItem help = Menu("&Help");
            help.DropDownItems.Add("&Commands...", null, (s, e) => ShowTool(new CommandsHelp()));
            help.DropDownItems.Add("Send &Log...", null, (s, e) => ShowTool(new SendLog(false)));
            help.DropDownItems.Add("Check for &Updates...", null, (s, e) => CheckForUpdate(true));
            help.DropDownItems.Add("Last &Exception...", null, (s, e) => MessageBox.Show(this, LastExceptionLogger.LoadLastEvent(), "Last Exception"));
            AssociateProjectFiles();
        }

        private void ShowTool(Form tool)
        {
            using (tool) DialogHelper.ShowDialog(this, tool);
        }

        /// <summary>Options saves to Settings.ini; the editor then puts the settings in force, the compiler's path among them.</summary>
        public void ShowOptions()
        {
            ShowTool(new ProgramOptions());
            StartUp.ApplySettings();
            FsxCompilerSupport.SetupBglCompiler();
            MapArea.Invalidate(true);
        }

        /// <summary>The updater information file is read from UPDATER InformationSource, G's address by default.</summary>
        public static bool CheckForUpdate(bool manual)
        {
            return U.TryUpdate(SYRITIAEnvironment.GlobalSettings.GetValue("UPDATER", "InformationSource", G.CheckForUpdateInformationSource), manual);
        }

        /// <summary>
        /// At start, with the auto update check on and the reminder in use, the check runs once
        /// Frequency days have passed since LastDateChecked (yyyyMMdd), which it then sets to today.
        /// </summary>
        public static bool UpdateCheckDue()
        {
            var global = SYRITIAEnvironment.GlobalSettings;
            if (!G.Settings.GetValue("GENERAL", "AutoUpdateCheck", true) || !global.GetValue("UPDATER", "UseReminder", true))
                return false;
            DateTime last;
            bool due = !DateTime.TryParseExact(global.GetValue("UPDATER", "LastDateChecked", 0).ToString(CultureInfo.InvariantCulture), "yyyyMMdd",
                CultureInfo.InvariantCulture, DateTimeStyles.None, out last) || (DateTime.Today - last).TotalDays >= global.GetValue("UPDATER", "Frequency", 10);
            if (due) global.SetValue("UPDATER", "LastDateChecked", U.CurrentDateToInt());
            return due;
        }

        /// <summary>Associates the project files with the editor for the current user.</summary>
        private static void AssociateProjectFiles()
        {
            string application = Application.ExecutablePath;
            // Windows always has the user's Classes key; a new Mono registry does not yet.
            Microsoft.Win32.Registry.CurrentUser.CreateSubKey(@"Software\Classes").Close();
            SDELog.LogInfo(AssociateFilePerUser.SetAssociation(AssociateFilePerUser.CurrentUserClassesKey, ".ad4", "SYRITIA.Project",
                "Airport Design Editor Project", application, application));
        }
    }
}
