Imports AlreLor.ApplicationBuildingBlocks
Imports AlreLor.ApplicationBuildingBlocks.Configuration
Imports AlreLor.ApplicationBuildingBlocks.Cryptography

''' <summary>
''' Each test builds its own objects, and only the settings test touches the disk, in a folder of
''' its own.
''' </summary>
Public Class BuildingBlocksTests
    Private Enum Sample
        ''' <summary>
        ''' Only BingSatellite carries a description, so the two members cover both paths of
        ''' GetEnumDescription.
        ''' </summary>
        <EnumDescription("Bing Satellite")>
        BingSatellite
        Plain
    End Enum

    <Fact>
    Public Sub SettingsAreKeptAcrossSaveAndFreshLoad()
        ' A GUID-named folder keeps runs apart, and the Finally block removes it even when an
        ' assertion fails.
        Dim folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Try
            ' Written as MyAppSettings writes it, with a "\" path (MONO_IOMAP maps it under mono).
            Dim file As String = folder & "\mysettings.config"
            ' The file is written by hand, so LoadAppSettings reads a document that
            ' SaveAppSettings did not make.
            System.IO.File.WriteAllText(file, "<?xml version=""1.0""?><configuration><appSettings><add key=""DataEncription"" value=""false"" /></appSettings></configuration>")
            Dim settings As New ConfigurationMenager(file)
            settings.LoadAppSettings()
            Assert.Equal("false", settings.AppSettings.Get("DataEncription"))
            ' A key that is missing reads as Nothing.
            Assert.Null(settings.AppSettings.Get("HomeZoom"))
            settings.AppSettings.Set("HomeZoom", "12")
            ' Set on an existing key replaces its value instead of adding a second one.
            settings.AppSettings.Set("DataEncription", "True")
            settings.SaveAppSettings()

            ' A new instance has nothing cached, so both values must have come back through the
            ' file.
            Dim reloaded As New ConfigurationMenager(file)
            reloaded.LoadAppSettings()
            Assert.Equal("12", reloaded.AppSettings.Get("HomeZoom"))
            Assert.Equal("True", reloaded.AppSettings.Get("DataEncription"))
        Finally
            Directory.Delete(folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub EncryptedTextComesBackOnlyWithTheSameKey()
        ' With the default IV the cipher text depends only on the key and the text, with no IV in
        ' front.
        Dim symm As New Symmetric(Symmetric.Provider.TripleDES, True)
        symm.Key.Text = "first key"
        Dim plain As New Data With {.Text = "2024-01-31 10:00:00"}
        Dim stored As String = symm.Encrypt(plain).Hex
        Assert.NotEqual(plain.Hex, stored)

        ' A separate instance with the same key text derives the same key and IV, because both
        ' come from the key alone.
        Dim sameKey As New Symmetric(Symmetric.Provider.TripleDES, True)
        sameKey.Key.Text = "first key"
        Assert.Equal("2024-01-31 10:00:00", sameKey.Decrypt(New Data With {.Hex = stored}).Text)
        ' Empty input takes Decrypt's early return.
        Assert.Equal("", sameKey.Decrypt(New Data).Text)

        Dim otherKey As New Symmetric(Symmetric.Provider.TripleDES, True)
        otherKey.Key.Text = "second key"
        Dim result As String = Nothing
        ' A wrong key may throw on the padding or give other text; either passes, as long as the
        ' original text doesn't come back.
        Try
            result = otherKey.Decrypt(New Data With {.Hex = stored}).Text
        Catch ex As System.Security.Cryptography.CryptographicException
        End Try
        Assert.NotEqual("2024-01-31 10:00:00", result)
    End Sub

    <Fact>
    Public Sub Md5IsGivenAsUpperCaseHex()
        ' A fixed digest checks the algorithm together with Hex's upper-case, dash-free form.
        Assert.Equal("900150983CD24FB0D6963F7D28E17F72", New Hash(Hash.Provider.MD5).Calculate(New Data("abc")).Hex)
    End Sub

    <Fact>
    Public Sub DescriptionFallsBackToTheName()
        Assert.Equal("Bing Satellite", EnumDescriptionAttribute.GetEnumDescription(Sample.BingSatellite))
        Assert.Equal("Plain", EnumDescriptionAttribute.GetEnumDescription(Sample.Plain))
    End Sub

    <Fact>
    Public Sub WordWrapBreaksAtTheWidth()
        ' The width is 12: "Google Maps" is 11 characters, and adding " Hybrid" would make 18, so
        ' the line breaks there; "Hybrid China" is exactly 12, which isn't above the width, so it
        ' stays on one line.
        Dim lines As String() = "Google Maps Hybrid China".WordWrap(12).Split({Environment.NewLine}, StringSplitOptions.None)
        Assert.Equal(New String() {"Google Maps", "Hybrid China"}, lines)
    End Sub

    <Fact>
    Public Sub ReplaceAllReplacesEveryGivenChar()
        ' "/" and ":" each become one space; with the space already there, "Map /a:b" turns into
        ' "Map  a b".
        Assert.Equal("Map  a b", "Map /a:b".ReplaceAll(New Char() {"/"c, ":"c}, " "))
    End Sub
End Class
