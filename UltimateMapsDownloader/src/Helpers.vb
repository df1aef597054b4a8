Imports DevExpress.XtraEditors
Imports GMap.NET.MapProviders
Imports AlreLor.ApplicationBuildingBlocks
Imports System.IO
Imports System.Net
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Windows.Forms

Public Class Helpers

#Region "Ultimate Maps Downloader"

	''' <summary>
	''' Builds a two-column DataTable, "text" holding each member's description from
	''' EnumDescriptionAttribute and "value" holding its integer value, then binds it to the
	''' ComboBox; when bIsNulable is True a blank row with a DBNull value comes first, so "no
	''' selection" is a real, selectable entry.
	''' </summary>
	Public Shared Sub fillDropDownListWithEnums(ByRef dropDownList As ComboBox, typeEnum As Type, Optional bIsNulable As Boolean = False)
		Dim dt As New DataTable
		dt.Columns.Add("text")
		dt.Columns.Add("value")

		Dim dr As DataRow
		If bIsNulable Then
			dr = dt.NewRow()
			dr("text") = ""
			dr("value") = DBNull.Value
			dt.Rows.Add(dr)
		End If

		For Each enumValue As Integer In [Enum].GetValues(typeEnum)
			' The integer is turned back into its enum member, via its name and Enum.Parse,
			' because GetEnumDescription needs the member as an [Enum] rather than a plain
			' Integer.
			Dim v As String = EnumDescriptionAttribute.GetEnumDescription(CType([Enum].Parse(typeEnum, [Enum].GetName(typeEnum, enumValue)), [Enum]))
			dr = dt.NewRow()
			dr("text") = v
			dr("value") = enumValue
			dt.Rows.Add(dr)
		Next
		With dropDownList
			.DisplayMember = "text"
			.ValueMember = "value"
			' DisplayMember and ValueMember are set before DataSource, so the control binds
			' straight to the "text" and "value" columns.
			.DataSource = dt
			If bIsNulable Then
				.SelectedValue = DBNull.Value
			Else
				' GetValues returns members sorted by their binary value, so the default selection
				' is the lowest-valued member, which may differ from the first declared one.
				.SelectedValue = CInt([Enum].GetValues(typeEnum)(0))
			End If
		End With
	End Sub

	''' <summary>
	''' Fills a DevExpress LookUpEdit from the same kind of text/value table as the ComboBox
	''' overload, and sets up its popup to show only the "text" column, with no header, footer, grid
	''' lines or resizing.
	''' </summary>
	Public Shared Sub fillDropDownListWithEnums(ByRef dropDownList As LookUpEdit, typeEnum As Type, Optional bIsNulable As Boolean = False)
		Dim dt As New DataTable
		dt.Columns.Add("text")
		dt.Columns.Add("value")

		Dim dr As DataRow
		If bIsNulable Then
			dr = dt.NewRow()
			dr("text") = ""
			dr("value") = DBNull.Value
			dt.Rows.Add(dr)
		End If

		For Each enumValue As Integer In [Enum].GetValues(typeEnum)
			Dim v As String = EnumDescriptionAttribute.GetEnumDescription(CType([Enum].Parse(typeEnum, [Enum].GetName(typeEnum, enumValue)), [Enum]))
			dr = dt.NewRow()
			dr("text") = v
			dr("value") = enumValue
			dt.Rows.Add(dr)
		Next
		With dropDownList
			.Properties.Columns.AddRange(New DevExpress.XtraEditors.Controls.LookUpColumnInfo() {New DevExpress.XtraEditors.Controls.LookUpColumnInfo("text", "Text")})
			' An empty NullText makes a DBNull edit value, including the blank nullable row, show
			' as an empty box.
			.Properties.NullText = ""
			.Properties.PopupSizeable = False
			.Properties.ShowFooter = False
			.Properties.ShowHeader = False
			.Properties.ShowLines = False
			.Properties.DisplayMember = "text"
			.Properties.ValueMember = "value"
			.Properties.DataSource = dt
			If bIsNulable Then
				.EditValue = DBNull.Value
			Else
				.EditValue = CInt([Enum].GetValues(typeEnum)(0))
			End If
		End With
	End Sub

	''' <summary>
	''' Scales an image to a certain percentage
	''' </summary>
	''' <param name="imgPhoto">Your original image</param>
	''' <param name="nPercent">scale factor eg: 0.25 for 25%</param>
	Public Shared Function ScaleImageByPercent(imgPhoto As Image, nPercent As [Double]) As Image
		Dim sourceWidth As Integer = imgPhoto.Width
		Dim sourceHeight As Integer = imgPhoto.Height
		Dim sourceX As Integer = 0
		Dim sourceY As Integer = 0
		Dim destX As Integer = 0
		Dim destY As Integer = 0

		' Both sides are scaled by the same factor, so an 800x600 image with nPercent 0.25 becomes
		' 200x150; the 24bpp target drops any alpha channel.
		Dim destWidth As Integer = CInt(sourceWidth * nPercent)
		Dim destHeight As UInteger = CUInt(sourceHeight * nPercent)

		Dim bmPhoto As New Bitmap(destWidth, CInt(destHeight), System.Drawing.Imaging.PixelFormat.Format24bppRgb)
		' Copying the source DPI keeps the printed size in proportion to the pixel change.
		bmPhoto.SetResolution(imgPhoto.HorizontalResolution, imgPhoto.VerticalResolution)

		Dim grPhoto As Graphics = Graphics.FromImage(bmPhoto)
		grPhoto.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic

		grPhoto.DrawImage(imgPhoto, New Rectangle(destX, destY, destWidth, CInt(destHeight)), New Rectangle(sourceX, sourceY, sourceWidth, sourceHeight), GraphicsUnit.Pixel)

		' Only the Graphics is disposed here; the returned bitmap belongs to the caller.
		grPhoto.Dispose()
		Return bmPhoto
	End Function


	''' <summary>
	''' Resized image size Required.
	''' Will keep the image at the same proportions and fill the left over space with a light gray background.
	''' </summary>
	Public Shared Function ResizeImageFixedSize(imgPhoto As Image, Width As Int32, Height As Int32) As Image
		Dim sourceWidth As Int32 = imgPhoto.Width
		Dim sourceHeight As Int32 = imgPhoto.Height
		Dim sourceX As Int32 = 0
		Dim sourceY As Int32 = 0
		Dim destX As Int32 = 0
		Dim destY As Int32 = 0

		Dim nScale As Single = 0
		Dim nScaleW As Single = 0
		Dim nScaleH As Single = 0

		' The smaller of the two ratios is used, so the whole image fits inside the target box
		' without cropping.
		nScaleW = CSng(Width) / CSng(sourceWidth)
		nScaleH = CSng(Height) / CSng(sourceHeight)

		' Example: 800x600 into 200x200 gives nScaleW 0.25 and nScaleH 0.333; the height ratio is
		' not smaller, so nScale is 0.25, destY = (200 - 150) / 2 = 25, and the image is drawn at
		' 200x150 with 25-pixel bands above and below.
		If nScaleH < nScaleW Then
			nScale = nScaleH
			destX = Convert.ToInt16((Width - sourceWidth * nScale) / 2)
		Else
			nScale = nScaleW
			destY = Convert.ToInt16((Height - sourceHeight * nScale) / 2)
		End If

		Dim destWidth As Int32 = CInt(CSng(sourceWidth * nScale))
		Dim destHeight As Int32 = CInt(CSng(sourceHeight * nScale))

		Dim bmPhoto As New Bitmap(Width, Height, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
		bmPhoto.SetResolution(imgPhoto.HorizontalResolution, imgPhoto.VerticalResolution)

		Dim grPhoto As Graphics = Graphics.FromImage(bmPhoto)
		' The canvas is cleared before drawing, so the bands that the fitted image leaves
		' uncovered stay light gray.
		grPhoto.Clear(Color.LightGray)
		grPhoto.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic

		grPhoto.DrawImage(imgPhoto, New Rectangle(destX, destY, destWidth, destHeight), New Rectangle(sourceX, sourceY, sourceWidth, sourceHeight), GraphicsUnit.Pixel)

		grPhoto.Dispose()
		Return bmPhoto
	End Function

	''' <summary>
	''' Convert UMD map type to GMAP-NET map provider
	''' </summary>
	Public Shared Function UmdMapType2GmapMapProvider(t As Enums.MapTypeFlag) As GMapProvider
		' Maps each application map type to a GMap.NET provider instance; the four Google types
		' choose the China variant when MyAppSettings.UseGoogleChinaMaps is set, and every other
		' type has one fixed provider.
		Select Case t
			Case Enums.MapTypeFlag.GoogleHybrid
				' IIf returns Object, so the CType cast is needed to return a GMapProvider.
				Return CType(IIf(MyAppSettings.UseGoogleChinaMaps, GMapProviders.GoogleChinaHybridMap, GMapProviders.GoogleHybridMap), GMapProvider)

			Case Enums.MapTypeFlag.GoogleMap
				Return CType(IIf(MyAppSettings.UseGoogleChinaMaps, GMapProviders.GoogleChinaMap, GMapProviders.GoogleMap), GMapProvider)

			Case Enums.MapTypeFlag.GoogleSatellite
				Return CType(IIf(MyAppSettings.UseGoogleChinaMaps, GMapProviders.GoogleChinaSatelliteMap, GMapProviders.GoogleSatelliteMap), GMapProvider)

			Case Enums.MapTypeFlag.GoogleTerrain
				Return CType(IIf(MyAppSettings.UseGoogleChinaMaps, GMapProviders.GoogleChinaTerrainMap, GMapProviders.GoogleTerrainMap), GMapProvider)

			Case Enums.MapTypeFlag.OpenStreetMap
				Return GMapProviders.OpenStreetMap

			Case Enums.MapTypeFlag.OpenCycleMap
				Return GMapProviders.OpenCycleMap

			Case Enums.MapTypeFlag.OpenCycleTransportMap
				Return GMapProviders.OpenCycleTransportMap

			Case Enums.MapTypeFlag.OpenCycleLandscapeMap
				Return GMapProviders.OpenCycleLandscapeMap

			Case Enums.MapTypeFlag.OpenSeaMap
				Return GMapProviders.OpenSeaMapHybrid

			Case Enums.MapTypeFlag.Wikimapia
				Return GMapProviders.WikiMapiaMap

			Case Enums.MapTypeFlag.BingMap
				Return GMapProviders.BingMap

			Case Enums.MapTypeFlag.BingSatellite
				Return GMapProviders.BingSatelliteMap

			Case Enums.MapTypeFlag.BingHybrid
				Return GMapProviders.BingHybridMap

			Case Enums.MapTypeFlag.BingLondon
				Return GMapProviders.BingLondonMap

			Case Enums.MapTypeFlag.BingOrdnance
				Return GMapProviders.BingOrdnanceMap

			Case Enums.MapTypeFlag.YahooHybrid
				Return GMapProviders.YahooHybridMap

			Case Enums.MapTypeFlag.YahooMap
				Return GMapProviders.YahooMap

			Case Enums.MapTypeFlag.YahooSatellite
				Return GMapProviders.YahooSatelliteMap

			Case Enums.MapTypeFlag.ArcGIS_Map
				Return GMapProviders.ArcGIS_World_Street_Map

			Case Enums.MapTypeFlag.ArcGIS_Satellite
				Return GMapProviders.ArcGIS_Imagery_World_2D_Map

			Case Enums.MapTypeFlag.ArcGIS_Terrain
				Return GMapProviders.ArcGIS_World_Terrain_Base_Map

			Case Enums.MapTypeFlag.ArcGIS_Topo
				Return GMapProviders.ArcGIS_World_Topo_Map

		End Select
		' Any flag value without a Case branch ends here and raises an exception instead of
		' returning Nothing.
		Throw New Exception("Unknown sever")
	End Function

	''' <summary>
	''' Convert GMAP-NET map provider to UMD map type
	''' </summary>
	Public Shared Function GmapMapProvider2UmdMapType(t As GMapProvider) As Enums.MapTypeFlag
		' Reverse of UmdMapType2GmapMapProvider, keyed on the provider's runtime type and tested
		' in order, with the first match winning. The standard and China Google variants both map
		' to the same flag, so the current China setting decides which provider comes back when
		' the flag is converted again.
		If TypeOf t Is GoogleHybridMapProvider OrElse TypeOf t Is GoogleChinaHybridMapProvider Then
			Return Enums.MapTypeFlag.GoogleHybrid

		ElseIf TypeOf t Is GoogleMapProvider OrElse TypeOf t Is GoogleChinaMapProvider Then
			Return Enums.MapTypeFlag.GoogleMap

		ElseIf TypeOf t Is GoogleSatelliteMapProvider OrElse TypeOf t Is GoogleChinaSatelliteMapProvider Then
			Return Enums.MapTypeFlag.GoogleSatellite

		ElseIf TypeOf t Is GoogleTerrainMapProvider OrElse TypeOf t Is GoogleChinaTerrainMapProvider Then
			Return Enums.MapTypeFlag.GoogleTerrain

		ElseIf TypeOf t Is OpenStreetMapProvider Then
			Return Enums.MapTypeFlag.OpenStreetMap

		ElseIf TypeOf t Is OpenCycleMapProvider Then
			Return Enums.MapTypeFlag.OpenCycleMap

		ElseIf TypeOf t Is OpenCycleTransportMapProvider Then
			Return Enums.MapTypeFlag.OpenCycleTransportMap

		ElseIf TypeOf t Is OpenCycleLandscapeMapProvider Then
			Return Enums.MapTypeFlag.OpenCycleLandscapeMap

		ElseIf TypeOf t Is OpenSeaMapHybridProvider Then
			Return Enums.MapTypeFlag.OpenSeaMap

		ElseIf TypeOf t Is WikiMapiaMapProvider Then
			Return Enums.MapTypeFlag.Wikimapia

		ElseIf TypeOf t Is BingMapProvider Then
			Return Enums.MapTypeFlag.BingMap

		ElseIf TypeOf t Is BingSatelliteMapProvider Then
			Return Enums.MapTypeFlag.BingSatellite

		ElseIf TypeOf t Is BingHybridMapProvider Then
			Return Enums.MapTypeFlag.BingHybrid

		ElseIf TypeOf t Is BingLondonMapProvider Then
			Return Enums.MapTypeFlag.BingLondon

		ElseIf TypeOf t Is BingOrdnanceMapProvider Then
			Return Enums.MapTypeFlag.BingOrdnance

		ElseIf TypeOf t Is YahooMapProvider Then
			Return Enums.MapTypeFlag.YahooMap

		ElseIf TypeOf t Is YahooHybridMapProvider Then
			Return Enums.MapTypeFlag.YahooHybrid

		ElseIf TypeOf t Is YahooSatelliteMapProvider Then
			Return Enums.MapTypeFlag.YahooSatellite

		ElseIf TypeOf t Is ArcGIS_World_Street_MapProvider Then
			Return Enums.MapTypeFlag.ArcGIS_Map

		ElseIf TypeOf t Is ArcGIS_Imagery_World_2D_MapProvider Then
			Return Enums.MapTypeFlag.ArcGIS_Satellite

		ElseIf TypeOf t Is ArcGIS_World_Terrain_Base_MapProvider Then
			Return Enums.MapTypeFlag.ArcGIS_Terrain

		ElseIf TypeOf t Is ArcGIS_World_Topo_MapProvider Then
			Return Enums.MapTypeFlag.ArcGIS_Topo

		End If
		' Providers not covered by any test above raise an exception.
		Throw New Exception("Unknown sever")
	End Function

	''' <summary>
	''' Downloads URL synchronously to SavePath and returns the path actually used. A leading "~\"
	''' is replaced with MyAppSettings.CacheLocation, so "~\tiles\a.png" becomes the cache location
	''' followed by "tiles\a.png", which depends on that setting ending in a separator. WebClient
	''' errors propagate to the caller.
	''' </summary>
	Public Shared Function DownloadImageFromWeb(URL As String, SavePath As String) As String
		If SavePath.StartsWith("~\") Then
			SavePath = SavePath.Replace("~\", MyAppSettings.CacheLocation)
		End If

		Using client As New WebClient()
			client.DownloadFile(URL, SavePath)
		End Using
		Return SavePath
	End Function

	''' <summary>
	''' Encrypts text with TripleDES through Cryptography.Symmetric and returns the cipher as a hex
	''' string; QuickDecrypt uses the same provider and key text, so it reverses this output.
	''' </summary>
	Public Shared Function QuickEncrypt(s As String) As String
		Dim data As New Cryptography.Data
		Dim symm As New Cryptography.Symmetric(Cryptography.Symmetric.Provider.TripleDES, True)
		symm.Key.Text = "YOUR_ENCRYPTION_KEY"
		data.Text = s
		Return symm.Encrypt(data).Hex
	End Function

	Public Shared Function QuickDecrypt(s As String) As String
		Dim data As New Cryptography.Data
		Dim symm As New Cryptography.Symmetric(Cryptography.Symmetric.Provider.TripleDES, True)
		symm.Key.Text = "YOUR_ENCRYPTION_KEY"
		' The input must be the hex form produced by QuickEncrypt, because it is loaded through
		' the Hex property before decrypting.
		data.Hex = s
		Return symm.Decrypt(data).Text
	End Function


	''' <summary>
	''' Recursively create sub-folders based on the resource (File / folder) relational path
	''' </summary>
	''' <param name="path">Resource relational path</param>
	Public Shared Sub CreateSubFolders(path As String)
		' The path is split on both "\" and the platform separator, then rebuilt with "\" one
		' segment at a time, creating each missing level. Example: "C:\a\b" checks "C:\a" and then
		' "C:\a\b"; the first segment is never checked or created itself.
		Dim sfString As String() = path.Split(New Char() {"\"c, IO.Path.DirectorySeparatorChar})
		Dim folderString As New Text.StringBuilder
		folderString.Append(sfString(0))
		For i As Integer = 1 To sfString.Length - 1
			folderString.Append("\")
			folderString.Append(sfString(i))
			If Not Directory.Exists(folderString.ToString()) Then
				Directory.CreateDirectory(folderString.ToString())
			End If
		Next
	End Sub

	''' <summary>
	''' Shows a DevExpress error box owned by the active form, or else by the main form, or by no
	''' owner when neither exists; ShowInfo, ShowWarning and ShowConfirm pick their owner the same
	''' way.
	''' </summary>
	Public Shared Sub ShowError(ErrorMessage As String, Optional Header As String = "An error has occurred (Ultimate Maps Downloader)")
		Dim parentForm As Form = Nothing
		If Form.ActiveForm IsNot Nothing Then
			parentForm = Form.ActiveForm
		ElseIf MyAppForms.MainForm IsNot Nothing Then
			parentForm = MyAppForms.MainForm
		End If
		XtraMessageBox.Show(parentForm, ErrorMessage, Header, MessageBoxButtons.OK, MessageBoxIcon.Error)
	End Sub

	Public Shared Sub ShowInfo(Message As String, Optional Header As String = "Ultimate Maps Downloader")
		Dim parentForm As Form = Nothing
		If Form.ActiveForm IsNot Nothing Then
			parentForm = Form.ActiveForm
		ElseIf MyAppForms.MainForm IsNot Nothing Then
			parentForm = MyAppForms.MainForm
		End If
		XtraMessageBox.Show(parentForm, Message, Header, MessageBoxButtons.OK, MessageBoxIcon.Information)
	End Sub
	Public Shared Sub ShowWarning(Message As String, Optional Header As String = "Ultimate Maps Downloader")
		Dim parentForm As Form = Nothing
		If Form.ActiveForm IsNot Nothing Then
			parentForm = Form.ActiveForm
		ElseIf MyAppForms.MainForm IsNot Nothing Then
			parentForm = MyAppForms.MainForm
		End If
		XtraMessageBox.Show(parentForm, Message, Header, MessageBoxButtons.OK, MessageBoxIcon.Warning)
	End Sub

	Public Shared Function ShowConfirm(Message As String, Optional Header As String = "Ultimate Maps Downloader") As Boolean
		Dim parentForm As Form = Nothing
		If Form.ActiveForm IsNot Nothing Then
			parentForm = Form.ActiveForm
		ElseIf MyAppForms.MainForm IsNot Nothing Then
			parentForm = MyAppForms.MainForm
		End If

		Dim r As DialogResult = XtraMessageBox.Show(parentForm, Message, Header, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
		' Only a Yes click counts as confirmation; No and closing the box both return False.
		Return (r = DialogResult.Yes)
	End Function

	''' <summary>
	''' Serializes obj with BinaryFormatter and returns the bytes as Base64. Nothing becomes "",
	''' which Base64Deserializer turns back into Nothing, so a null value survives the round trip;
	''' obj's type must be serializable or Serialize throws.
	''' </summary>
	Public Shared Function Base64Serializer(obj As Object) As String
		If obj Is Nothing Then
			Return ""
		End If

		Dim bf As New BinaryFormatter
		Dim str As String
		Dim ms As New IO.MemoryStream
		bf.Serialize(ms, obj)
		str = Convert.ToBase64String(ms.ToArray)
		ms.Close()

		Return str
	End Function

	Public Shared Function Base64Deserializer(str As String) As Object
		If str Is Nothing OrElse str = "" Then
			Return Nothing
		End If

		Dim bf As New BinaryFormatter
		Dim obj As Object
		' Text that is not valid Base64 throws here, before any deserialization is attempted.
		Dim bytes As Byte() = Convert.FromBase64String(str)
		Dim ms As New IO.MemoryStream(bytes)
		obj = bf.Deserialize(ms)
		ms.Close()

		Return obj
	End Function

#End Region

End Class
