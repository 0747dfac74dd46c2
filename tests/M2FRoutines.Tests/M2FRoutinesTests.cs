/*
 * Tests for the library's ShortcutShell and M2FLicense classes. The shortcut tests make a shortcut
 * in one fresh temp folder pointing at another, resolve it, and check that missing, non-shortcut
 * and fake shortcut files give an empty string with a reason in ErrorMsg. The licence test expects
 * every call to fail and report an error.
 */
using System;
using System.IO;
using M2FRoutines;
using Xunit;

public class ShortcutShellTests {
    // The library splits paths at backslashes, as on Windows; MONO_IOMAP maps them here.
    private static string NewFolder() {
        // Format "N" gives 32 hex digits without hyphens, so each call makes a new, empty folder.
        string dir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"));
        Directory.CreateDirectory(dir);
        return dir.Replace('/', '\\');
    }

    [Fact]
    public void MadeShortcutResolvesToItsTargetFolder() {
        string where = NewFolder(), target = NewFolder();
        var shell = new ShortcutShell();
        Assert.True(shell.MakeShortcut(where, "Archive", target, true), shell.ErrorMsg);
        // A second instance resolves the link, so the result comes from the file on disk rather
        // than state kept by the instance that made it.
        Assert.Equal(target, new ShortcutShell().ResolveShortcutFolder(where + "\\Archive.lnk"));
    }

    [Fact]
    public void ResolvingSomethingThatIsNoShortcutGivesNothingAndSaysWhy() {
        string where = NewFolder();
        var shell = new ShortcutShell();
        Assert.Equal("", shell.ResolveShortcutFolder(where + "\\missing.lnk"));
        Assert.StartsWith("File Not found", shell.ErrorMsg);
        // Files are written through the forward-slash form, while the library is given the
        // backslash form.
        File.WriteAllText(where.Replace('\\', '/') + "/note.txt", "x");
        Assert.Equal("", shell.ResolveShortcutFolder(where + "\\note.txt"));
        Assert.StartsWith("File is not a shortcut", shell.ErrorMsg);
        File.WriteAllText(where.Replace('\\', '/') + "/fake.lnk", "no shortcut");
        Assert.Equal("", shell.ResolveShortcutFolder(where + "\\fake.lnk"));
        Assert.NotEqual("", shell.ErrorMsg);
    }
}

public class M2FLicenseTests {
    [Fact]
    public void TheLicenceComponentRefuses() {
        var licence = new M2FLicense();
        Assert.False(licence.Init());
        Assert.StartsWith("[oLicense]", licence.ErrorMsg());
        Assert.Equal(-1, licence.IGetMailToFileLicense("someone", "code"));
        Assert.NotEqual("", licence.ErrorMsg());
        Assert.Equal("[Error]", licence["someone", "code", "until", "since"]);
    }
}
