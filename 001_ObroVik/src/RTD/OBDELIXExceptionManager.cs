using System;
using System.Text;
using System.Windows.Forms;

namespace ObroVik.RTD
{
	/// <summary>
	/// Turns an exception into text and shows it to the user.
	/// </summary>
	public class OBDELIXExceptionManager
	{
		public enum UserErrorDefaultButton
		{
			Default
		}

		/// <summary>
		/// The exception and each inner one in turn: type, message and stack trace.
		/// </summary>
		public static string ExceptionToString(Exception exception)
		{
			StringBuilder text = new StringBuilder();
			for (Exception e = exception; e != null; e = e.InnerException)
			{
				if (e != exception)
				{
					text.AppendLine("Inner exception:");
				}
				text.AppendLine(e.GetType().FullName + ": " + e.Message);
				if (e.StackTrace != null)
				{
					text.AppendLine(e.StackTrace);
				}
			}
			return text.ToString();
		}

		/// <summary>
		/// A message box with the text, followed by the exception's details.
		/// </summary>
		public static DialogResult ShowDialog(string caption, string text, Exception exception,
			MessageBoxButtons buttons, MessageBoxIcon icon, UserErrorDefaultButton defaultButton)
		{
			string message = text + Environment.NewLine + Environment.NewLine + "Details:" + Environment.NewLine + ExceptionToString(exception);
			return MessageBox.Show(message, caption, buttons, icon, MessageBoxDefaultButton.Button1);
		}
	}
}
