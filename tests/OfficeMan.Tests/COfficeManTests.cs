/*
 * Sets up a document and a working folder that holds an old page image and a subfolder. It checks
 * that the image printer gives false for RunPrt(2), then that MakeImageByShell still deletes the
 * folder's files while keeping the subfolder.
 */
using System.IO;
using OfficeMan;
using Xunit;

public class COfficeManTests
{
    [Fact]
    public void OpenOfficeClearsTheOldPagesAndNeedsTheImagePrinter()
    {
        string doc = Path.Combine(Path.GetTempPath(), "officeman_test.docx");
        File.WriteAllText(doc, "text");
        var office = new COfficeMan(doc) { wDir = Path.Combine(Path.GetTempPath(), "officeman_wdir") };
        Directory.CreateDirectory(Path.Combine(office.wDir, "keep"));
        File.WriteAllText(Path.Combine(office.wDir, "temp000.jpg"), "old page");

        Assert.False(new CImagePrinter(doc).RunPrt(2));
        office.MakeImageByShell();

        Assert.Empty(Directory.GetFiles(office.wDir));
        Assert.True(Directory.Exists(Path.Combine(office.wDir, "keep")));
    }
}
