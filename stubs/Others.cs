// Stand-ins for outside libraries that no registry serves here, written from this project's
// callers only: the Enterprise Library exception policy, the Infragistics style manager, the
// PowerPacks PrintForm, and the licence file reader (WallBracerBinaryFileHandler).
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Printing;
using System.IO;
using System.Windows.Forms;

namespace Microsoft.Practices.EnterpriseLibrary.ExceptionHandling
{
    /// <summary>Every policy logs the exception to standard error; none asks for a rethrow.</summary>
    public static class ExceptionPolicy
    {
        public static bool HandleException(Exception exceptionToHandle, string policyName)
        {
            Console.Error.WriteLine("[" + policyName + "] " + exceptionToHandle);
            return false;
        }
    }
}

namespace Infragistics.Win.AppStyling
{
    /// <summary>
    /// Reads the style library. The program holds no Infragistics control, so there is nothing for
    /// it to style.
    /// </summary>
    public static class StyleManager
    {
        public static void Load(string fileName) => File.ReadAllBytes(fileName);
    }
}

namespace Microsoft.VisualBasic.PowerPacks.Printing
{
    /// <summary>Prints, or previews, a picture of a form as it stands on the screen, on one page.</summary>
    public class PrintForm : Component
    {
        public enum PrintOption { FullWindow, ClientAreaOnly }

        public PrintForm(Form parentForm) { }

        public PrintForm(IContainer container) { container.Add(this); }

        public PrinterSettings PrinterSettings { get; set; } = new PrinterSettings();

        public System.Drawing.Printing.PrintAction PrintAction { get; set; } = System.Drawing.Printing.PrintAction.PrintToPrinter;

        public void Print(Form printForm, PrintOption printFormOption)
        {
            Rectangle area = printFormOption == PrintOption.ClientAreaOnly
                ? new Rectangle(printForm.PointToScreen(Point.Empty), printForm.ClientSize)
                : printForm.Bounds;
            // only the part of the form that lies on the screen can be copied; the rest stays blank
            Bitmap picture = new Bitmap(area.Width, area.Height);
            Rectangle onScreen = Rectangle.Intersect(area, SystemInformation.VirtualScreen);
            if (!onScreen.IsEmpty)
                using (Graphics screen = Graphics.FromImage(picture))
                    screen.CopyFromScreen(onScreen.Location, new Point(onScreen.X - area.X, onScreen.Y - area.Y), onScreen.Size);

            PrintDocument document = new PrintDocument { PrinterSettings = PrinterSettings };
            document.DefaultPageSettings.Landscape = PrinterSettings.DefaultPageSettings.Landscape;
            document.DefaultPageSettings.Margins = PrinterSettings.DefaultPageSettings.Margins;
            document.PrintPage += (sender, e) =>
            {
                Rectangle bounds = e.MarginBounds;
                float scale = Math.Min(1f, Math.Min((float)bounds.Width / picture.Width, (float)bounds.Height / picture.Height));
                e.Graphics.DrawImage(picture, bounds.X, bounds.Y, picture.Width * scale, picture.Height * scale);
            };
            if (PrintAction == System.Drawing.Printing.PrintAction.PrintToPreview)
            {
                using (PrintPreviewDialog preview = new PrintPreviewDialog { Document = document })
                    preview.ShowDialog(printForm);
            }
            else
                document.Print();
        }
    }
}

namespace WallBracerBinaryFileHandler
{
    public interface IWallBracerBinaryFile
    {
        DateTime ReadExpDate();
    }

    /// <summary>
    /// Stand-in for the licence file reader. It has no licence to read and always answers a date
    /// already past, so the program's expiry check refuses every start.
    /// </summary>
    public class WBBinaryFileHandler : IWallBracerBinaryFile
    {
        public DateTime ReadExpDate() => DateTime.Today.AddDays(-1);
    }
}
