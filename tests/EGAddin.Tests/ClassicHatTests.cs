/*
 * Checks that the ClassicHat task turns the size typed in txtSize into the x and y bounds of its
 * grid loop. It also checks that the size is written to a state file and shown again when a second
 * run starts from that file.
 */
using System.IO;
using System.Windows.Forms;
using EGAddin.ClassicHat;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

public class ClassicHatTests
{
    [Fact]
    public void TheSizeTypedMakesTheGridAndASecondRunStartsFromIt()
    {
        // GetTempFileName creates the file, so it is deleted to leave an unused path and make the
        // first run start with no saved state.
        string state = Path.GetTempFileName();
        File.Delete(state);
        string output = HostRun.Run(new ClassicHat(), HostRun.Consumer(null), state, form =>
        {
            form.Find<TextBox>("txtSize").Text = "3";
            form.Press("btnOK");
        });
        Assert.Contains("do x = -3 to 3 by .5;", output);
        Assert.Contains("proc g3d; plot y*x=z; run;", output);

        string shown = null;
        output = HostRun.Run(new ClassicHat(), HostRun.Consumer(null), state, form =>
        {
            shown = form.Find<TextBox>("txtSize").Text;
            form.Press("btnCancel");
        });
        Assert.Equal("3", shown);
        Assert.Contains("cancelled", output);
    }

    [Fact]
    public void TextThatIsNoNumberKeepsTheLastGoodSize()
    {
        string output = HostRun.Run(new ClassicHat(), HostRun.Consumer(null), null, form =>
        {
            form.Find<TextBox>("txtSize").Text = "7";
            // "7x" fails to parse, so the bounds keep the last good size, 7, giving -7 to 7.
            form.Find<TextBox>("txtSize").Text = "7x";
            form.Press("btnOK");
        });
        Assert.Contains("do y = -7 to 7 by .5;", output);
    }
}
