/*
 * Positions and shows child forms relative to an owner form, and wraps the standard open, save and
 * folder dialogs so each returns its DialogResult and chosen path together in a GetPathArgs. The
 * positioning methods fix the child's border. They then either offset its location from the
 * owner's top-left corner by a percentage or let WinForms center it, and the shorter overloads
 * delegate with a default of 15 percent. The open and folder pickers pass the start folder through
 * ValidateDirectoryPath, so a folder that does not exist falls back to the dialog's own default;
 * the save dialogs use the given folder as is.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.IO;
using Ookii.Dialogs;

namespace WelnoVex.AirportDesignEditor.Helpers
{
	public static class DialogHelper
	{
		/// <summary>
		/// Filters use the WinForms description|pattern form; CsvFilter adds an all-files entry as
		/// a second pair.
		/// </summary>
		public static string ImageFilter = "Image files | *.jpg; *.bmp; *.gif; *.png";
		public static string ProjectFilter = "SYRITIA Projects | *.syritia; *.ad2; *.ad3; *.ad4";
		public static string BglFilter = "Bgl Files | *.bgl";
		public static string XmlFilter = "XML Files | *.xml";
		public static string MdlFilter = "Model Files|*.mdl";
		public static string AsmFilter = "ASM Files | *.asm";
		public static string AdtoFilter = "SYRITIA Export Files|*.adto";
		public static string CsvFilter = "csv files (*.csv)|*.csv|All files (*.*)|*.*";

		public static DialogResult ShowDialog(Form owner, Form child)
		{
			return ShowDialog(owner, child, 15, 15);
		}

		/// <summary>
		/// Factors are percentages of the owner's size: an owner 1005 by 800 with factor 15 gives
		/// dx = 150 (150.75 truncated by the cast) and dy = 120, so the child opens 150 and 120
		/// pixels in from the owner's top-left corner. The Manual start position is needed,
		/// otherwise WinForms ignores the Location set here.
		/// </summary>
		public static DialogResult ShowDialog(Form owner, Form child, double widthFactor, double heightFactor)
		{
			child.StartPosition = FormStartPosition.Manual;
			child.FormBorderStyle = FormBorderStyle.FixedSingle;

			int dx = (int)(owner.Width * widthFactor / 100.0);
			int dy = (int)(owner.Height * heightFactor / 100.0);

			child.Location = new Point(owner.Left + dx, owner.Top + dy);
			return child.ShowDialog(owner);
		}

		/// <summary>
		/// Same placement as ShowDialog but modeless: it returns at once, and the child stays owned
		/// by owner, so it is minimised and closed along with it.
		/// </summary>
		public static void Show(Form owner, Form child, double widthFactor, double heightFactor)
		{
			child.StartPosition = FormStartPosition.Manual;
			child.FormBorderStyle = FormBorderStyle.FixedSingle;


			int dx = (int)(owner.Width * widthFactor / 100.0);
			int dy = (int)(owner.Height * heightFactor / 100.0);

			child.Location = new Point(owner.Left + dx, owner.Top + dy);
			child.Show(owner);
		}

		public static void Show(Form owner, Form child)
		{
			Show(owner, child, 15, 15);
		}

		public static void ShowPropertyDialog(Form owner)
		{
			// The map shows the same dialog modeless; a modal show needs it hidden first.
			G.PropertyDialog.Hide();
			// Uses a 10 percent offset instead of the 15 percent used by the shorter overloads.
			ShowDialog(owner, G.PropertyDialog, 10, 10);
		}

		public static DialogResult CenterDialogOnParent(Form owner, Form child)
		{
			child.StartPosition = FormStartPosition.CenterParent;
			child.FormBorderStyle = FormBorderStyle.FixedSingle;
			return child.ShowDialog(owner);
		}

		/// <summary>
		/// CenterScreen ignores the owner's position; owner is used only to make the dialog modal
		/// to it.
		/// </summary>
		public static DialogResult CenterDialogOnScreen(Form owner, Form child)
		{
			child.StartPosition = FormStartPosition.CenterScreen;
			child.FormBorderStyle = FormBorderStyle.FixedSingle;
			return child.ShowDialog(owner);
		}

		public static GetPathArgs OpenFile(string title, string initialPath, string filter)
		{
			DialogResult dr;
			string path=string.Empty;

			using (OpenFileDialog ofd = new OpenFileDialog())
			{
				// A missing folder comes back as an empty string, so the dialog opens at its own
				// default location.
				ofd.InitialDirectory = ValidateDirectoryPath(initialPath);
				ofd.Title = title;
				ofd.Filter = filter;
				// FilterIndex is one-based, so 1 preselects the first description|pattern pair of
				// the filter.
				ofd.FilterIndex = 1;
				dr = ofd.ShowDialog();
				path = ofd.FileName;
			}

			// The path is read whether or not the user confirmed, so callers should test Result
			// before using SelectedPath.
			return new GetPathArgs(dr, path);
		}

		public static GetPathArgs OpenFile(string title, string initialPath)
		{
			DialogResult dr;
			string path = string.Empty;

			using (OpenFileDialog ofd = new OpenFileDialog())
			{
				ofd.InitialDirectory = ValidateDirectoryPath(initialPath);
				ofd.Title = title;
				// No filter is set here, so every file type is listed.
				dr = ofd.ShowDialog();
				path = ofd.FileName;
			}

			return new GetPathArgs(dr, path);
		}




		public static GetPathArgs SaveFile(string title, string initialPath, string filename, string filter)
		{
			DialogResult dr;
			string path = string.Empty;

			using (SaveFileDialog sfd = new SaveFileDialog())
			{
				// The folder is used as given, without the ValidateDirectoryPath check.
				sfd.InitialDirectory = initialPath;
				sfd.Title = title;
				sfd.FileName = filename;
				sfd.Filter = filter;
				sfd.FilterIndex = 1;
				dr = sfd.ShowDialog();
				path = sfd.FileName;
			}

			return new GetPathArgs(dr, path);
		}

		public static GetPathArgs SaveFile(string title, string initialPath, string filename, string filter, bool overwritePrompt)
		{
			DialogResult dr;
			string path = string.Empty;

			using (SaveFileDialog sfd = new SaveFileDialog())
			{
				sfd.InitialDirectory = initialPath;
				sfd.Title = title;
				sfd.FileName = filename;
				sfd.Filter = filter;
				sfd.FilterIndex = 1;
				// Passing false suppresses the confirmation shown when an existing file is picked;
				// the four-argument overload keeps the dialog's default.
				sfd.OverwritePrompt = overwritePrompt;
				dr = sfd.ShowDialog();
				path = sfd.FileName;
			}

			return new GetPathArgs(dr, path);
		}





		public static GetPathArgs GetFolder(string title, string initialPath)
		{
			DialogResult dr;
			string path = string.Empty;

			using (VistaFolderBrowserDialog fbd = new VistaFolderBrowserDialog())
			{
				fbd.SelectedPath = ValidateDirectoryPath(initialPath);
				fbd.Description = title;
				// Makes the Ookii Vista-style folder picker show the description text as its
				// window title.
				fbd.UseDescriptionForTitle = true;

				dr = fbd.ShowDialog();
				path = fbd.SelectedPath;
			}

			return new GetPathArgs(dr, path);
		}

		/// <summary>
		/// Appends a trailing backslash before the existence check, e.g. C:\Scenery becomes
		/// C:\Scenery\, and returns an empty string when that folder does not exist, which the
		/// dialogs treat as no initial folder.
		/// </summary>
		private static string ValidateDirectoryPath(string initialPath)
		{
			//	Initialise the initial directory  
			if (!initialPath.EndsWith(@"\", StringComparison.CurrentCulture))
			{
				initialPath += @"\";
			}

			initialPath = Directory.Exists(initialPath) ? initialPath : "";
			return initialPath;


		}
	}


	/// <summary>
	/// Carries a dialog's outcome and path; both are set only through the constructor, so callers
	/// see them read-only.
	/// </summary>
	public class GetPathArgs
	{
		public GetPathArgs(DialogResult result, string path)
		{
			Result = result;
			SelectedPath = path;
		}

		public string SelectedPath { get; private set; }
		public DialogResult Result { get; private set; }
	}
}
