/*
 * Runs the program's non-public static Main by reflection while a WinForms timer polls for the
 * first open form. The timer records the form's title and string fields, then clicks its OK button
 * so that Main returns, and the asserts check the title and the message.
 */
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Xunit;

public class ProgramTests
{
    [Fact]
    public void MainShowsTheInformationBoxAndReturnsAfterOk()
    {
        string title = null, text = null;
        // Ticks through the message loop that keeps running on this thread while Main shows its
        // box.
        var timer = new Timer { Interval = 200 };
        timer.Tick += (s, e) =>
        {
            var box = Application.OpenForms.Cast<Form>().FirstOrDefault();
            if (box == null) return;
            // Stopped before clicking, so only the first box is read.
            timer.Stop();
            title = box.Text;
            // The box draws its message itself: read it from the form's string fields.
            text = string.Join("|", box.GetType().GetFields(BindingFlags.Instance | BindingFlags.NonPublic)
                .Where(f => f.FieldType == typeof(string)).Select(f => (string)f.GetValue(box)));
            box.Controls.OfType<Button>().Single(b => b.Text == "OK").PerformClick();
        };
        timer.Start();

        var program = System.Type.GetType("ElneRen.PackageStub.Program, ElneRenPackageStub", true);
        var main = program.GetMethod("Main", BindingFlags.Static | BindingFlags.NonPublic);
        main.Invoke(null, null);

        Assert.Equal("ElneRen Update Package", title);
        Assert.Contains("Цей пакет оновлення обробляється програмою ElneRen. Запустіть оновлення з програми.", text);
    }
}
