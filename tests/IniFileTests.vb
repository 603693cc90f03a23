Imports WindowsApplication1

''' <summary>
''' Needs no NewMachine: each test gets a settings file of its own under a new temporary folder.
''' </summary>
Public Class IniFileTests

    Private ReadOnly ini As String = Path.Combine(TempDir(), "test.ini")

    <Fact>
    Public Sub MissingFileSectionKeyOrNumberGivesTheDefault()
        ' Nothing exists yet, so both reads return their defaults.
        Assert.Equal("Japanese", IniFile.Load(ini, "General", "Language", "Japanese"))
        Assert.Equal(0, IniFile.LoadInt(ini, "Previous", "FrameworkVersion", 0))

        File.WriteAllLines(ini, {"[General]", "Language=English", "[Previous]", "FrameworkVersion=two"})
        Assert.Equal("English", IniFile.Load(ini, "General", "Language", "Japanese"))
        ' Language exists only under General, so asking for it under Previous gives the default;
        ' "two" fails Integer.TryParse and also gives the default.
        Assert.Equal("Japanese", IniFile.Load(ini, "Previous", "Language", "Japanese"))
        Assert.Equal(0, IniFile.LoadInt(ini, "Previous", "FrameworkVersion", 0))
        Assert.Equal(0, IniFile.LoadInt(ini, "Other", "FrameworkVersion", 0))
    End Sub

    <Fact>
    Public Sub WriteSetsOneKeyAndKeepsTheRest()
        File.WriteAllLines(ini, {"; settings", "[General]", "Language=English", "[Previous]", "FrameworkVersion=1"})

        ' Worked case: the case-blind match rewrites Language as LANGUAGE, Font lands after it
        ' before [Previous], and Window is appended as a new section, with the comment line kept
        ' first.
        IniFile.Write(ini, "general", "LANGUAGE", "Japanese", "Normal")
        IniFile.Write(ini, "General", "Font", "Gothic")
        IniFile.Write(ini, "Window", "Width", "480")
        Assert.Equal({"; settings", "[General]", "LANGUAGE=Japanese", "Font=Gothic", "[Previous]", "FrameworkVersion=1", "[Window]", "Width=480"}, File.ReadAllLines(ini))
        ' "Normal" is parsed by name into FileAttributes.Normal.
        Assert.Equal(FileAttributes.Normal, File.GetAttributes(ini))
    End Sub

End Class
