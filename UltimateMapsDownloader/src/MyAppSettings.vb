Imports System.ComponentModel
Imports AlreLor.ApplicationBuildingBlocks.Configuration
Imports AlreLor.ApplicationBuildingBlocks.Cryptography
Imports AlreLor.ApplicationBuildingBlocks

''' <summary>
''' Exposes application settings as Shared properties that all go through one lazily created
''' ConfigurationMenager; the private constructor means the class is used only through its Shared
''' members. Each property builds its storage key from its own accessor name, reads or writes
''' through GetAppConfig/SetAppConfig, and returns a hard-coded default when the stored value is
''' missing or cannot be parsed.
''' </summary>
Public Class MyAppSettings
#Region "Initialisation"
    ' Variable for handling application settings
    Private Shared m_ConfigurationMenagerP As AlreLor.ApplicationBuildingBlocks.Configuration.ConfigurationMenager = Nothing
    ''' <summary>
    ''' Private so that no instance can be created; all state lives in the Shared field behind
    ''' ConfigurationMenager.
    ''' </summary>
    Private Sub New()
    End Sub
    ''' <summary>
    ''' Builds the settings manager on first access and returns the same instance afterwards; every
    ''' read and write in this class passes through here, so whichever property is touched first
    ''' creates the folder and the default file if they are absent.
    ''' </summary>
    Private Shared ReadOnly Property ConfigurationMenager As AlreLor.ApplicationBuildingBlocks.Configuration.ConfigurationMenager
        Get
            ' The per-user roaming AppData folder plus a subfolder; it is recomputed on each
            ' access but only used while the manager is still Nothing.
            Dim SettingsFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & _
                                                System.IO.Path.DirectorySeparatorChar & _
                                                "UltimateMapsDownloader"
            ' Only the first call initialises; later calls skip straight to returning the cached
            ' manager.
            If m_ConfigurationMenagerP Is Nothing Then
                ' The manager gets the file path before the file is checked or written; the file
                ' is created below, before LoadAppSettings is called.
                m_ConfigurationMenagerP = New AlreLor.ApplicationBuildingBlocks.Configuration.ConfigurationMenager(SettingsFolder & "\mysettings.config")
                ' Chr(92) is a backslash, so this tests the same path that was handed to the
                ' constructor.
                If Not System.IO.File.Exists(SettingsFolder & Chr(92) + "mysettings.config") Then
                    ' Make sure the default application settins file is created
                    If Not System.IO.Directory.Exists(SettingsFolder) = True Then
                        ' Create the sub folders
                        Helpers.CreateSubFolders(SettingsFolder)
                    End If
                    ' The default file holds a single appSettings entry, DataEncription=false, so
                    ' the flag-driven GetAppConfig/SetAppConfig overloads start in plain-text mode
                    ' on a new install.
                    Dim DefaultSettings As String = "<?xml version=" & Chr(34) & "1.0" & Chr(34) & "?><configuration><appSettings><add key=" & Chr(34) & "DataEncription" & Chr(34) & " value=" & Chr(34) & "false" & Chr(34) & " /></appSettings></configuration>"
                    ' File.WriteAllText throws if the folder is missing, which is why the folder
                    ' is created first when it does not exist.
                    System.IO.File.WriteAllText(SettingsFolder & Chr(92) + "mysettings.config", DefaultSettings)
                End If
                ' Loading happens after the default write, so a first run loads the defaults that
                ' were just written.
                m_ConfigurationMenagerP.LoadAppSettings()
                ' Both checks protect against a file with no appSettings or no DataEncription key;
                ' in either case the flag is left as it is.
                If m_ConfigurationMenagerP.AppSettings IsNot Nothing AndAlso m_ConfigurationMenagerP.AppSettings.Get("DataEncription") IsNot Nothing Then
                    ' A value of "do" in any letter case, with surrounding spaces ignored,
                    ' switches the flag to "True" in memory.
                    If m_ConfigurationMenagerP.AppSettings.Get("DataEncription").ToLower.Trim = "do" Then
                        ' Runs while m_ConfigurationMenagerP is already assigned, so its own
                        ' access to ConfigurationMenager returns this instance instead of starting
                        ' initialisation again.
                        DoAppConfigDataEncription()
                    End If
                End If
            End If
            Return m_ConfigurationMenagerP
        End Get
    End Property
    ''' <summary>
    ''' Changes the flag on the loaded settings; this method does not call SaveAppSettings itself.
    ''' </summary>
    Private Shared Sub DoAppConfigDataEncription()
        ConfigurationMenager.AppSettings.Set("DataEncription", "True")
    End Sub
    ' Use it for reading the string settings
    Private Shared Function GetAppConfig(ByVal key As String) As String
        ' Picks the decrypting path only when the flag reads "true" after lower-casing and
        ' trimming, e.g. " TRUE" decrypts while "false" reads plain text.
        If ConfigurationMenager.AppSettings.Get("DataEncription").ToLower.Trim = "true" Then
            Return GetAppConfig(key, True)
        Else
            Return GetAppConfig(key, False)
        End If
    End Function
    ''' <summary>
    ''' Reads one key; when encripted is True the stored text is taken as hex-encoded TripleDES
    ''' cipher text and decrypted, otherwise it is returned exactly as stored.
    ''' </summary>
    Private Shared Function GetAppConfig(ByVal key As String, ByVal encripted As Boolean) As String
        If encripted = True Then
            Dim crypt As Symmetric, decrText As AlreLor.ApplicationBuildingBlocks.Cryptography.Data
            Dim encryptedKey As String = ConfigurationMenager.AppSettings.Get(key)
            If encryptedKey Is Nothing Then Return "" ' in the case of the Key not being initialised in the appConfig file 
            If encryptedKey = "" Then Return "" 'bug corection: getting back the encription key as 0 length string type causes the program to fail responding at the startup.
            decrText = New AlreLor.ApplicationBuildingBlocks.Cryptography.Data
            ' The Hex setter loads the stored hex string as the cipher bytes to decrypt.
            decrText.Hex = encryptedKey
            ' A new Symmetric object is created on every read; nothing is cached between calls.
            crypt = New AlreLor.ApplicationBuildingBlocks.Cryptography.Symmetric(Symmetric.Provider.TripleDES, True)
            ' This key text must stay identical to the one in the writing overload, or values
            ' already stored encrypted can no longer be read back.
            crypt.Key.Text = "<symmetric-key>" ' This is the secret key salt 
            ' The decrypted bytes come back as a Data object and are returned through its Text
            ' property.
            Return crypt.Decrypt(decrText).Text
        Else ' The value is not encripted 
            ' The plain path returns Nothing when the key is absent; every property getter treats
            ' that the same as "".
            Return ConfigurationMenager.AppSettings.Get(key)
        End If
    End Function
    ''' <summary>
    ''' Flag-driven writer: it encrypts only when DataEncription reads "true", delegates to the
    ''' three-argument overload, then saves.
    ''' </summary>
    Private Shared Sub SetAppConfig(ByVal key As String, ByVal value As String)
        If ConfigurationMenager.AppSettings.Get("DataEncription").ToLower.Trim = "true" Then
            SetAppConfig(key, value, True)
        Else
            SetAppConfig(key, value, False)
        End If
        ConfigurationMenager.SaveAppSettings()
    End Sub
    ' Use it for writing the string settings
    Private Shared Sub SetAppConfig(ByVal key As String, ByVal value As String, ByVal encript As Boolean)
        ' When encript is True the value is TripleDES-encrypted and stored as hex text, which is
        ' the form the reading overload expects.
        If encript = True Then
            Dim crypt As Symmetric, encrText As AlreLor.ApplicationBuildingBlocks.Cryptography.Data
            encrText = New AlreLor.ApplicationBuildingBlocks.Cryptography.Data
            ' Same provider as the reading overload, so values written here can be decrypted
            ' there.
            crypt = New AlreLor.ApplicationBuildingBlocks.Cryptography.Symmetric(Symmetric.Provider.TripleDES, True)
            crypt.Key.Text = "<symmetric-key>"  ' This is the secret key salt 
            ' The plain value goes in through Text; Encrypt returns a Data object whose Hex form
            ' is what gets stored.
            encrText.Text = value
            ConfigurationMenager.AppSettings.Set(key, crypt.Encrypt(encrText).Hex)
        Else ' write al value without encryption 
            ' Stored exactly as given, with no conversion.
            ConfigurationMenager.AppSettings.Set(key, value)
        End If
    ' Saves right after each set, so every property setter persists immediately and there is no
    ' batching of changes.
    ConfigurationMenager.SaveAppSettings()
    End Sub

#End Region ' initialisation
    'Insert bellow the settings properties
#Region "Properties = license info"
    ''' <summary>
    ''' Returns True only when the decrypted "KH" value equals the fixed hex string that
    ''' RegisterApplication stores after a successful check.
    ''' </summary>
    Public Shared ReadOnly Property IsRegisteredProduct() As Boolean
        Get

            ' Decryption is forced here regardless of DataEncription; a missing or empty entry
            ' comes back as "".
            Dim key As String = GetAppConfig("KH", True)
            ' Because the decrypting read returns "" for a missing key, Length is never called on
            ' Nothing.
            If key.Length > 0 AndAlso key = "B4FA7A5DA5AF2E63D97F819A5362CDA0" Then
                Return True

            Else
                Return False
            End If
        End Get
    End Property
    ''' <summary>
    ''' Returns the first-run date stored encrypted under "DFR"; on the first read it records the
    ''' current time and returns Date.Now.
    ''' </summary>
    Public Shared ReadOnly Property DateFirstRun() As Date
        Get
            Try
                ' Decrypted read, so the stored text is cipher hex rather than a readable date.
                Dim dte As String = GetAppConfig("DFR", True)
                If dte.Length > 0 Then
                    ' Date.Parse uses the current culture on the "yyyy-MM-dd HH:mm:ss" text that
                    ' the Else branch writes.
                    Return Date.Parse(dte)
                Else
                    ' Writes a fixed layout with encryption forced; the three-argument overload
                    ' saves immediately, so later reads take the Then branch.
                    SetAppConfig("DFR", DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"), True)
                End If
            Catch
                ' A failure in decryption, parsing or saving is rethrown only while a debugger is
                ' attached; otherwise it is swallowed and execution falls through to Date.Now.
                If (Debugger.IsAttached) Then Throw
            End Try
            ' Reached both on the first-run path and after a swallowed error; in both cases the
            ' current time is returned.
            Return Date.Now
        End Get
    End Property
    ''' <summary>
    ''' The licensed name is stored without encryption; an empty or missing value reads as "TRIAL
    ''' COPY".
    ''' </summary>
    Public Shared Property LicensedUserFullName() As String
        Get
            ' Property accessors compile to methods named get_X and set_X, so Substring(3) turns
            ' "get_LicensedUserFullName" into "_LicensedUserFullName"; getter and setter agree on
            ' that key, and renaming the property leaves the old stored value unreachable.
            Dim key As String = System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3)
            Dim fullName As String = GetAppConfig(key, False)
            ' In VB string comparison Nothing equals "", so a missing key is already caught by the
            ' first test and no method is ever called on Nothing.
            If fullName = "" Or fullName Is Nothing Then
                ' likely trail copy
                Return "TRIAL COPY"
            Else
                Try
                    Return fullName
                Catch
                    If (Debugger.IsAttached) Then Throw
                    Return "TRIAL COPY"
                End Try

            End If

        End Get
        Set(ByVal value As String)
            ' "set_LicensedUserFullName".Substring(3) also gives "_LicensedUserFullName", matching
            ' the getter's key; written in plain text and saved at once.
            SetAppConfig(System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3), value, False)
        End Set
    End Property
    ''' <summary>
    ''' Same pattern as the licensed name, with "NO ORDER ID" as the fallback for an empty or
    ''' missing value.
    ''' </summary>
    Public Shared Property OrderId() As String
        Get
            ' Stripping three characters from "get_OrderId" gives the stored key "_OrderId".
            Dim myKey As String = System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3)
            Dim order As String = GetAppConfig(myKey, False)
            If order = "" Or order Is Nothing Then
                ' likely trail copy
                Return "NO ORDER ID"
            Else
                Try
                    Return order
                Catch
                    If (Debugger.IsAttached) Then Throw
                    Return "NO ORDER ID"
                End Try

            End If
        End Get
        Set(ByVal value As String)
            ' Plain-text write under "_OrderId", saved immediately.
            SetAppConfig(System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3), value, False)
        End Set

    End Property

    ''' <summary>
    ''' Hashes the trimmed key with MD5; only when its hex form equals the fixed licence hash does
    ''' it store that hash under "KH" and today's date under "RD", both encrypted, and return True.
    ''' </summary>
    Public Shared Function RegisterApplication(ByVal key As String) As Boolean
        ' Spaces around a pasted key are removed before hashing, so " abc " and "abc" give the
        ' same hash; a Nothing key would throw here.
        key = key.Trim
        Dim licKey As String = "B4FA7A5DA5AF2E63D97F819A5362CDA0"
        ' A new MD5 hasher is created on each call.
        Dim hs As New Hash(Hash.Provider.MD5)
        Dim data As New AlreLor.ApplicationBuildingBlocks.Cryptography.Data(key)
        ' The outcome depends on the hash comparison: the hex of the hashed key must equal licKey
        ' exactly.
        If (licKey.Length > 5) AndAlso (hs.Calculate(data).Hex = licKey) Then
            ' Stores the constant rather than the user's key, and that constant is exactly what
            ' IsRegisteredProduct compares against.
            SetAppConfig("KH", licKey, True)

            ' Date.Today is converted implicitly to text to fit the String parameter, then
            ' encrypted and saved.
            SetAppConfig("RD", Date.Today, True)

            ' Both encrypted writes have already been saved when True is returned.
            Return True
        Else
            Return False
        End If

    End Function
#End Region

#Region "Properties in Option >> Setings => Application"
    ''' <summary>
    ''' UI style name returned as stored; "Seven Classic" when unset.
    ''' </summary>
    Public Shared Property ApplicationStyle() As String
        Get
            ' Key "_ApplicationStyle", taken from the accessor name as in the other properties.
            Dim key As String = System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3)
            Dim myValue As String = GetAppConfig(key, False)
            If myValue = "" Or myValue Is Nothing Then
                'Default Value 
                Return "Seven Classic"

            Else
                Try
                    Return myValue
                Catch
                    If (Debugger.IsAttached) Then Throw
                    Return "Seven Classic"
                End Try

            End If
        End Get
        Set(ByVal value As String)
            ' Stored in plain text under the same key the getter reads.
            SetAppConfig(System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3), value, False)
        End Set

    End Property
    ''' <summary>
    ''' Defaults to True when unset; Boolean.Parse accepts "True" or "False" in any case, and any
    ''' other text such as "yes" goes to the Catch and returns True.
    ''' </summary>
    Public Shared Property HolidaySkins() As Boolean
        Get
            Dim key As String = System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3)
            Dim myValue As String = GetAppConfig(key, False)
            If myValue = "" Or myValue Is Nothing Then
                'Default Value 
                Return True

            Else
                Try
                    Return Boolean.Parse(myValue)
                Catch
                    If (Debugger.IsAttached) Then Throw
                    Return True
                End Try

            End If
        End Get
        Set(ByVal value As Boolean)
            ' CStr writes "True" or "False", which Boolean.Parse in the getter reads back.
            SetAppConfig(System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3), CStr(value), False)
        End Set
    End Property

#End Region ' options => aplication

#Region "Properties in Option >> Setings => Builk Download"
    ''' <summary>
    ''' The enum is stored as its underlying number; Jpg is returned when the value is unset or
    ''' unreadable.
    ''' </summary>
    Public Shared Property SelectedImageFormat() As Enums.ImageTypes
        Get
            Dim key As String = System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3)
            Dim myValue As String = GetAppConfig(key, False)
            If myValue = "" Or myValue Is Nothing Then
                'Default Value 
                Return Enums.ImageTypes.Jpg
            Else
                Try
                    ' Enum.Parse accepts both the numeric text the setter writes and a member
                    ' name, so a hand-edited name also works; text that is neither throws and
                    ' falls back to Jpg.
                    Return CType(System.Enum.Parse(GetType(Enums.ImageTypes), myValue), Enums.ImageTypes)
                Catch
                    If (Debugger.IsAttached) Then Throw
                    Return Enums.ImageTypes.Jpg
                End Try

            End If
        End Get
        Set(ByVal value As Enums.ImageTypes)
            ' CInt followed by CStr stores the number, not the member name.
            SetAppConfig(System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3), CStr(CInt(value)), False)
        End Set
    End Property
    ''' <summary>
    ''' Integer setting, defaulting to 1024 when unset or unparsable.
    ''' </summary>
    Public Shared Property ZoomLevels() As Integer
        Get
            Dim key As String = System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3)
            Dim myValue As String = GetAppConfig(key, False)
            If myValue = "" Or myValue Is Nothing Then
                'Default Value 
                Return 1024
            Else
                Try
                    ' Integer.Parse throws on non-numeric or out-of-range text, e.g. "3000000000"
                    ' overflows Int32 and the Catch returns 1024.
                    Return Integer.Parse(myValue)
                Catch
                    If (Debugger.IsAttached) Then Throw
                    Return 1024
                End Try

            End If
        End Get
        Set(ByVal value As Integer)
            ' CStr writes the integer's digits so the getter can parse them back.
            SetAppConfig(System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3), CStr(value), False)
        End Set
    End Property
    ''' <summary>
    ''' Integer setting, defaulting to 256; the same parse-or-default rule applies.
    ''' </summary>
    Public Shared Property DownloadServers() As Integer
        Get
            Dim key As String = System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3)
            Dim myValue As String = GetAppConfig(key, False)
            If myValue = "" Or myValue Is Nothing Then
                'Default Value 
                Return 256
            Else
                Try
                    ' Parse failures fall to the Catch and return 256.
                    Return Integer.Parse(myValue)
                Catch
                    If (Debugger.IsAttached) Then Throw
                    Return 256
                End Try

            End If
        End Get
        Set(ByVal value As Integer)
            SetAppConfig(System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3), CStr(value), False)
        End Set
    End Property
    ''' <summary>
    ''' A path template whose brace placeholders are returned as literal text; this class never
    ''' replaces them.
    ''' </summary>
    Public Shared Property TileNamePattern() As String
        Get
            Dim key As String = System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3)
            Dim myValue As String = GetAppConfig(key, False)
            If myValue = "" Or myValue Is Nothing Then
                'Default Value 
                Return "{Path}\{Description}\{MapServer}\Zoom_{Zoom}\Tile_{i}x{j}"
            Else
                Try
                    Return myValue
                Catch
                    If (Debugger.IsAttached) Then Throw
                    Return "{Path}\{Description}\{MapServer}\Zoom_{Zoom}\Tile_{i}x{j}"
                End Try

            End If
        End Get
        Set(ByVal value As String)
            SetAppConfig(System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3), value, False)
        End Set
    End Property
    ''' <summary>
    ''' Defaults to the user's Personal (Documents) folder, which is looked up again on every read.
    ''' </summary>
    Public Shared Property DownloadMapPath() As String
        Get
            ' Resolved before the lookup so it can serve as the unset default and as the Catch
            ' fallback.
            Dim userFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            Dim key As String = System.Reflection.MethodBase.GetCurrentMethod().Name.Substring(3)
            Dim myValue As String = GetAppConfig(key, False)
            If myValue = "" Or myValue Is Nothing Then
                'Default Value 
                Return userFolder
            Else
                Try
                    Return myValue
                Catch
                    If (Debugger.IsAttached) Then Throw
                    Return userFolder
                End Try

            End If
        End Get
        Set(ByVal value As String)
            SetAppConfig(System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3), value, False)
        End Set
    End Property
    ''' <summary>
    ''' Boolean setting, False when unset or unparsable.
    ''' </summary>
    Public Shared Property chkJustCacheTilesForOfflineUse() As Boolean
        Get
            Dim key As String = System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3)
            Dim myValue As String = GetAppConfig(key, False)
            If myValue = "" Or myValue Is Nothing Then
                'Default Value 
                Return False
            Else
                Try
                    Return Boolean.Parse(myValue)
                Catch
                    If (Debugger.IsAttached) Then Throw
                    Return False
                End Try

            End If
        End Get
        Set(ByVal value As Boolean)
            SetAppConfig(System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3), CStr(value), False)
        End Set
    End Property
    ''' <summary>
    ''' Boolean setting, True when unset or unparsable.
    ''' </summary>
    Public Shared Property chkCombineTilesIntoLargeImage() As Boolean
        Get
            Dim key As String = System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3)
            Dim myValue As String = GetAppConfig(key, False)
            If myValue = "" Or myValue Is Nothing Then
                'Default Value 
                Return True
            Else
                Try
                    Return Boolean.Parse(myValue)
                Catch
                    If (Debugger.IsAttached) Then Throw
                    Return True
                End Try

            End If
        End Get
        Set(ByVal value As Boolean)
            SetAppConfig(System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3), CStr(value), False)
        End Set
    End Property
    ''' <summary>
    ''' Boolean setting, True when unset or unparsable.
    ''' </summary>
    Public Shared Property chkSaveDownloadedTilesontheDisk() As Boolean
        Get
            Dim key As String = System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3)
            Dim myValue As String = GetAppConfig(key, False)
            If myValue = "" Or myValue Is Nothing Then
                'Default Value 
                Return True
            Else
                Try
                    Return Boolean.Parse(myValue)
                Catch
                    If (Debugger.IsAttached) Then Throw
                    Return True
                End Try

            End If
        End Get
        Set(ByVal value As Boolean)
            SetAppConfig(System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3), CStr(value), False)
        End Set
    End Property
    ''' <summary>
    ''' Boolean setting, True when unset or unparsable.
    ''' </summary>
    Public Shared Property chkCreateTxtFileWithTileCoordinates() As Boolean
        Get
            Dim key As String = System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3)
            Dim myValue As String = GetAppConfig(key, False)
            If myValue = "" Or myValue Is Nothing Then
                'Default Value 
                Return True
            Else
                Try
                    Return Boolean.Parse(myValue)
                Catch
                    If (Debugger.IsAttached) Then Throw
                    Return True
                End Try

            End If
        End Get
        Set(ByVal value As Boolean)
            SetAppConfig(System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3), CStr(value), False)
        End Set
    End Property
    ''' <summary>
    ''' Boolean setting, False when unset or unparsable.
    ''' </summary>
    Public Shared Property chkCreateEsriJgwFile() As Boolean
        Get
            Dim key As String = System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3)
            Dim myValue As String = GetAppConfig(key, False)
            If myValue = "" Or myValue Is Nothing Then
                'Default Value 
                Return False
            Else
                Try
                    Return Boolean.Parse(myValue)
                Catch
                    If (Debugger.IsAttached) Then Throw
                    Return False
                End Try

            End If
        End Get
        Set(ByVal value As Boolean)
            SetAppConfig(System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3), CStr(value), False)
        End Set
    End Property
    ''' <summary>
    ''' Boolean setting, False when unset or unparsable.
    ''' </summary>
    Public Shared Property chkCombinetilesinlargertiles() As Boolean
        Get
            Dim key As String = System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3)
            Dim myValue As String = GetAppConfig(key, False)
            If myValue = "" Or myValue Is Nothing Then
                'Default Value 
                Return False
            Else
                Try
                    Return Boolean.Parse(myValue)
                Catch
                    If (Debugger.IsAttached) Then Throw
                    Return False
                End Try

            End If
        End Get
        Set(ByVal value As Boolean)
            SetAppConfig(System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3), CStr(value), False)
        End Set
    End Property
    ''' <summary>
    ''' Integer setting, 2 when unset or unparsable; this class applies no range check, so zero or
    ''' negative values are returned as stored.
    ''' </summary>
    Public Shared Property nmbLargerTileSize() As Integer
        Get
            Dim key As String = System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3)
            Dim myValue As String = GetAppConfig(key, False)
            If myValue = "" Or myValue Is Nothing Then
                'Default Value 
                Return 2
            Else
                Try
                    Return Integer.Parse(myValue)
                Catch
                    If (Debugger.IsAttached) Then Throw
                    Return 2
                End Try

            End If
        End Get
        Set(ByVal value As Integer)
            SetAppConfig(System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3), CStr(value), False)
        End Set
    End Property
#End Region

#Region "Properties in Option >> Setings => Cache"
    ''' <summary>
    ''' Boolean setting, True when unset or unparsable.
    ''' </summary>
    Public Shared Property UseRouteCache() As Boolean
        Get
            Dim key As String = System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3)
            Dim myValue As String = GetAppConfig(key, False)
            If myValue = "" Or myValue Is Nothing Then
                'Default Value 
                Return True
            Else
                Try
                    Return Boolean.Parse(myValue)
                Catch
                    If (Debugger.IsAttached) Then Throw
                    Return True
                End Try

            End If
        End Get
        Set(ByVal value As Boolean)
            SetAppConfig(System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3), CStr(value), False)
        End Set
    End Property
    ''' <summary>
    ''' Boolean setting, True when unset or unparsable.
    ''' </summary>
    Public Shared Property UsePlacemarkCache() As Boolean
        Get
            Dim key As String = System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3)
            Dim myValue As String = GetAppConfig(key, False)
            If myValue = "" Or myValue Is Nothing Then
                'Default Value 
                Return True
            Else
                Try
                    Return Boolean.Parse(myValue)
                Catch
                    If (Debugger.IsAttached) Then Throw
                    Return True
                End Try

            End If
        End Get
        Set(ByVal value As Boolean)
            SetAppConfig(System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3), CStr(value), False)
        End Set
    End Property
    ''' <summary>
    ''' Boolean setting, True when unset or unparsable.
    ''' </summary>
    Public Shared Property UseGeocoderCache() As Boolean
        Get
            Dim key As String = System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3)
            Dim myValue As String = GetAppConfig(key, False)
            If myValue = "" Or myValue Is Nothing Then
                'Default Value 
                Return True
            Else
                Try
                    Return Boolean.Parse(myValue)
                Catch
                    If (Debugger.IsAttached) Then Throw
                    Return True
                End Try

            End If
        End Get
        Set(ByVal value As Boolean)
            SetAppConfig(System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3), CStr(value), False)
        End Set
    End Property
#End Region ' Setings => Cache 

#Region "Access Mode "
    ''' <summary>
    ''' Boolean setting, False when unset or unparsable.
    ''' </summary>
    Public Shared Property ShowGrid() As Boolean
        Get
            Dim key As String = System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3)
            Dim myValue As String = GetAppConfig(key, False)
            If myValue = "" Or myValue Is Nothing Then
                'Default Value 
                Return False
            Else
                Try
                    Return Boolean.Parse(myValue)
                Catch
                    If (Debugger.IsAttached) Then Throw
                    Return False
                End Try

            End If
        End Get
        Set(ByVal value As Boolean)
            SetAppConfig(System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3), CStr(value), False)
        End Set
    End Property
#End Region ' Access mode

#Region "Directions Control Properties"
    ''' <summary>
    ''' Boolean setting, False when unset or unparsable.
    ''' </summary>
    Public Shared Property RoutesAvoidHighways() As Boolean
        Get
            Dim key As String = System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3)
            Dim myValue As String = GetAppConfig(key, False)
            If myValue = "" Or myValue Is Nothing Then
                'Default Value 
                Return False
            Else
                Try
                    Return Boolean.Parse(myValue)
                Catch
                    If (Debugger.IsAttached) Then Throw
                    Return False
                End Try

            End If
        End Get
        Set(ByVal value As Boolean)
            SetAppConfig(System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3), CStr(value), False)
        End Set
    End Property
    ''' <summary>
    ''' Boolean setting, False when unset or unparsable.
    ''' </summary>
    Public Shared Property RoutesWalkingMode() As Boolean
        Get
            Dim key As String = System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3)
            Dim myValue As String = GetAppConfig(key, False)
            If myValue = "" Or myValue Is Nothing Then
                'Default Value 
                Return False
            Else
                Try
                    Return Boolean.Parse(myValue)
                Catch
                    If (Debugger.IsAttached) Then Throw
                    Return False
                End Try

            End If
        End Get
        Set(ByVal value As Boolean)
            SetAppConfig(System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3), CStr(value), False)
        End Set
    End Property
#End Region ' Directions control properties

#Region " Settings=>GMap"
    ''' <summary>
    ''' GMap access mode stored as its number, ServerAndCache when unset or unreadable.
    ''' </summary>
    Public Shared Property LoadMapImagesFrom() As GMap.NET.AccessMode
        Get
            Dim key As String = System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3)
            Dim myValue As String = GetAppConfig(key, False)
            If myValue = "" Or myValue Is Nothing Then
                'Default Value 
                Return GMap.NET.AccessMode.ServerAndCache
            Else
                Try
                    ' Numeric text or a member name both parse; anything else throws and returns
                    ' ServerAndCache.
                    Return CType(System.Enum.Parse(GetType(GMap.NET.AccessMode), myValue), GMap.NET.AccessMode)
                Catch
                    If (Debugger.IsAttached) Then Throw
                    Return GMap.NET.AccessMode.ServerAndCache
                End Try

            End If
        End Get
        Set(ByVal value As GMap.NET.AccessMode)
            ' Written as the enum's number, as the other enum setters do.
            SetAppConfig(System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3), CStr(CInt(value)), False)
        End Set
    End Property
    ''' <summary>
    ''' GMap language stored as its number, English when unset or unreadable.
    ''' </summary>
    Public Shared Property GMapLenguage() As GMap.NET.LanguageType
        Get

            Dim key As String = System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3)
            Dim myValue As String = GetAppConfig(key, False)
            If myValue = "" Or myValue Is Nothing Then
                'Default Value 
                Return GMap.NET.LanguageType.English
            Else
                Try
                    Return CType(System.Enum.Parse(GetType(GMap.NET.LanguageType), myValue), GMap.NET.LanguageType)
                Catch
                    If (Debugger.IsAttached) Then Throw
                    Return GMap.NET.LanguageType.English
                End Try

            End If
        End Get
        Set(ByVal value As GMap.NET.LanguageType)
            SetAppConfig(System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3), CStr(CInt(value)), False)
        End Set
    End Property
    ''' <summary>
    ''' Map server stored as its number through CInt, BingSatellite when unset or when parsing
    ''' throws.
    ''' </summary>
    Public Shared Property DefaultMapServer() As Enums.MapTypeFlag
        Get
            Dim key As String = System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3)
            Dim myValue As String = GetAppConfig(key, False)
            If myValue = "" Or myValue Is Nothing Then
                'Default Value 
                Return Enums.MapTypeFlag.BingSatellite
            Else
                Try
                    Return CType(System.Enum.Parse(GetType(GMap.NET.LanguageType), myValue), Enums.MapTypeFlag)
                Catch
                    If (Debugger.IsAttached) Then Throw
                    Return Enums.MapTypeFlag.BingSatellite
                End Try

            End If
        End Get
        Set(ByVal value As Enums.MapTypeFlag)
            SetAppConfig(System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3), CStr(CInt(value)), False)
        End Set
    End Property
    ''' <summary>
    ''' Defaults to a Cache folder inside the same AppData folder that holds mysettings.config, with
    ''' a trailing separator; the DownloadMapPath default has no trailing separator.
    ''' </summary>
    Public Shared Property CacheLocation As String
        Get

            ' The literal already contains a backslash between the folder names, and
            ' DirectorySeparatorChar is added before and after it.
            Dim defaultCacheLocation As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & _
                                                System.IO.Path.DirectorySeparatorChar & _
                                                "UltimateMapsDownloader\Cache" & _
                                                System.IO.Path.DirectorySeparatorChar

            Dim key As String = System.Reflection.MethodBase.GetCurrentMethod().Name.Substring(3)
            Dim myValue As String = GetAppConfig(key, False)
            If myValue = "" Or myValue Is Nothing Then
                'Default Value 
                Return defaultCacheLocation
            Else
                Try
                    Return myValue
                Catch
                    If (Debugger.IsAttached) Then Throw
                    Return defaultCacheLocation
                End Try

            End If
        End Get
        Set(ByVal value As String)
            SetAppConfig(System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3), value, False)
        End Set
    End Property
    ''' <summary>
    ''' Boolean setting, False when unset or unparsable.
    ''' </summary>
    Public Shared Property UseGoogleChinaMaps() As Boolean
        Get
            Dim key As String = System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3)
            Dim myValue As String = GetAppConfig(key, False)
            If myValue = "" Or myValue Is Nothing Then
                'Default Value 
                Return False
            Else
                Try
                    Return Boolean.Parse(myValue)
                Catch
                    If (Debugger.IsAttached) Then Throw
                    Return False
                End Try

            End If
        End Get
        Set(ByVal value As Boolean)
            SetAppConfig(System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3), CStr(value), False)
        End Set
    End Property

    ''' <summary>
    ''' Double setting whose default is a fixed latitude.
    ''' </summary>
    Public Shared Property HomeLat() As Double
        Get
            Dim key As String = System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3)
            Dim myValue As String = GetAppConfig(key, False)
            If myValue = "" Or myValue Is Nothing Then
                'Default Value 
                Return 48.858051708916
            Else
                Try
                    ' Both this Double.Parse and the setter's CStr follow the current culture, so
                    ' the value reads back only while the decimal separator stays the same; text
                    ' that fails to parse returns the default.
                    Return Double.Parse(myValue)
                Catch
                    If (Debugger.IsAttached) Then Throw
                    Return 48.858051708916
                End Try

            End If
        End Get
        Set(ByVal value As Double)
            SetAppConfig(System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3), CStr(value), False)
        End Set
    End Property
    ''' <summary>
    ''' Double setting whose default is a fixed longitude, with the same culture-dependent round
    ''' trip as HomeLat.
    ''' </summary>
    Public Shared Property HomeLng() As Double
        Get
            Dim key As String = System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3)
            Dim myValue As String = GetAppConfig(key, False)
            If myValue = "" Or myValue Is Nothing Then
                'Default Value 
                Return 2.29449033737183
            Else
                Try
                    Return Double.Parse(myValue)
                Catch
                    If (Debugger.IsAttached) Then Throw
                    Return 2.29449033737183
                End Try

            End If
        End Get
        Set(ByVal value As Double)
            SetAppConfig(System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3), CStr(value), False)
        End Set
    End Property
    ''' <summary>
    ''' Integer zoom setting, 16 when unset or unparsable.
    ''' </summary>
    Public Shared Property HomeZoom() As Integer
        Get
            Dim key As String = System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3)
            Dim myValue As String = GetAppConfig(key, False)
            If myValue = "" Or myValue Is Nothing Then
                'Default Value 
                Return 16
            Else
                Try
                    Return Integer.Parse(myValue)
                Catch
                    If (Debugger.IsAttached) Then Throw
                    Return 16
                End Try

            End If
        End Get
        Set(ByVal value As Integer)
            SetAppConfig(System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3), CStr(value), False)
        End Set
    End Property

    ''' <summary>
    ''' Boolean setting, False when unset or unparsable.
    ''' </summary>
    Public Shared Property WorkOffline() As Boolean
        Get
            Dim key As String = System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3)
            Dim myValue As String = GetAppConfig(key, False)
            If myValue = "" Or myValue Is Nothing Then
                'Default Value 
                Return False
            Else
                Try
                    Return Boolean.Parse(myValue)
                Catch
                    If (Debugger.IsAttached) Then Throw
                    Return False
                End Try

            End If
        End Get
        Set(ByVal value As Boolean)
            SetAppConfig(System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3), CStr(value), False)
        End Set
    End Property


#End Region ' GMap settings



#Region "Foursquare"
    ' Both hold the text that Helpers.QuickEncrypt wrote; UmdProject decrypts them with QuickDecrypt
    Public Shared Property FoursquareClientID() As String
        Get
            ' Key "_FoursquareClientID"; a missing key returns "" rather than Nothing.
            Dim key As String = System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3)
            Dim myValue As String = GetAppConfig(key, False)
            If myValue = "" Or myValue Is Nothing Then
                'Default Value 
                Return ""
            Else
                Return myValue
            End If
        End Get
        Set(ByVal value As String)
            ' Written through the non-encrypting overload, so this class adds no TripleDES layer
            ' of its own.
            SetAppConfig(System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3), value, False)
        End Set
    End Property
    ''' <summary>
    ''' Same handling as the client ID: "" when missing, otherwise the stored text unchanged.
    ''' </summary>
    Public Shared Property FoursquareClientSecret() As String
        Get
            Dim key As String = System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3)
            Dim myValue As String = GetAppConfig(key, False)
            If myValue = "" Or myValue Is Nothing Then
                'Default Value 
                Return ""
            Else
                Return myValue
            End If
        End Get
        Set(ByVal value As String)
            ' Plain write under "_FoursquareClientSecret", saved immediately.
            SetAppConfig(System.Reflection.MethodBase.GetCurrentMethod.Name.Substring(3), value, False)
        End Set
    End Property
#End Region

End Class
