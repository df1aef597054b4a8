Namespace Configuration
    ''' <summary>
    ''' The appSettings of one XML settings file:
    ''' &lt;configuration&gt;&lt;appSettings&gt;&lt;add key=".." value=".."/&gt;&lt;/appSettings&gt;&lt;/configuration&gt;.
    ''' The file is opened through streams, so MONO_IOMAP maps a path written with "\".
    ''' </summary>
    Public Class ConfigurationMenager
        Private ReadOnly m_Path As String
        Private m_Document As XmlDocument

        ''' <summary>Key/value pairs; Get gives Nothing for a missing key, Set adds or replaces.</summary>
        Public ReadOnly Property AppSettings As New NameValueCollection

        Public Sub New(path As String)
            m_Path = path
        End Sub

        Public Sub LoadAppSettings()
            Dim doc As New XmlDocument
            Using stream As FileStream = File.OpenRead(m_Path)
                doc.Load(stream)
            End Using
            m_Document = doc
            AppSettings.Clear()
            For Each add As XmlElement In doc.SelectNodes("/configuration/appSettings/add")
                AppSettings.Set(add.GetAttribute("key"), add.GetAttribute("value"))
            Next
        End Sub

        ''' <summary>Writes AppSettings back; the rest of the loaded document is kept.</summary>
        Public Sub SaveAppSettings()
            If m_Document Is Nothing Then
                m_Document = New XmlDocument
                m_Document.LoadXml("<?xml version=""1.0""?><configuration />")
            End If
            Dim section As XmlNode = m_Document.SelectSingleNode("/configuration/appSettings")
            If section Is Nothing Then section = m_Document.DocumentElement.AppendChild(m_Document.CreateElement("appSettings"))
            For Each old As XmlNode In section.SelectNodes("add")
                section.RemoveChild(old)
            Next
            For Each key As String In AppSettings.AllKeys
                Dim add As XmlElement = m_Document.CreateElement("add")
                add.SetAttribute("key", key)
                add.SetAttribute("value", AppSettings.Get(key))
                section.AppendChild(add)
            Next
            Using stream As New FileStream(m_Path, FileMode.Create)
                m_Document.Save(stream)
            End Using
        End Sub
    End Class
End Namespace
