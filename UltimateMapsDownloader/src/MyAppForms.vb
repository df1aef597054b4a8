' Gives shared access to one lazily created main form and its MDI child windows.
Imports UltimateMapsDownloader.MyAppContext

Public Class MyAppForms
    ''' <summary>
    ''' Matches the exact type only, so subclasses are not found. When createIfNull is True, it
    ''' creates the form through a parameterless constructor that may be non-public and attaches it
    ''' to the main form without showing it.
    ''' </summary>
    Public Shared Function GetMdiChild(ByVal formType As System.Type, ByVal createIfNull As Boolean) As Form

        For Each CurrentChild As Form In MainForm.MdiChildren
            If CurrentChild.GetType Is formType Then
                Return CurrentChild
            End If
        Next

        If Not createIfNull Then
            Return Nothing
        End If

        Dim frm As Form = Activator.CreateInstance(formType, True)
        frm.MdiParent = MainForm
        Return frm
    End Function


#Region "Child MDI Forms"

    Private Shared m_MainForm As frmMain = Nothing
    Public Shared ReadOnly Property MainForm() As frmMain
        Get
            If (m_MainForm Is Nothing) Then
                m_MainForm = New frmMain()
            End If
            Return m_MainForm
        End Get
    End Property

    ''' <summary>
    ''' Each read returns the open map child if one exists, so callers share one window.
    ''' </summary>
    Public Shared ReadOnly Property frmMap() As frmMap
        Get
            Return GetMdiChild(GetType(frmMap), True)
        End Get
    End Property

#End Region

End Class
