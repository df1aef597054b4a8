<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOptions
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOptions))
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnOK = New DevExpress.XtraEditors.SimpleButton()
        Me.btnCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.btnClearCache = New DevExpress.XtraEditors.SimpleButton()
        Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl()
        Me.chkWalkingMode = New ucToggleSwitch()
        Me.chkAvoidHighways = New ucToggleSwitch()
        Me.ddlMapLenguage = New DevExpress.XtraEditors.LookUpEdit()
        Me.ddlCacheMode = New DevExpress.XtraEditors.LookUpEdit()
        Me.ddlDefaultMapServer = New DevExpress.XtraEditors.LookUpEdit()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkUseChinaMaps = New ucToggleSwitch()
        Me.chkGrid = New ucToggleSwitch()
        Me.chkUsePlacemarkCache = New ucToggleSwitch()
        Me.chkUseGeocoderCache = New ucToggleSwitch()
        Me.chkUseRouteCache = New ucToggleSwitch()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl1.SuspendLayout()
        CType(Me.ddlMapLenguage.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ddlCacheMode.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ddlDefaultMapServer.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(13, 14)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 25)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Get images from:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(17, 293)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(132, 25)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Select Maps Lenguage:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Image = CType(My.Resources.apply_32x32, System.Drawing.Image)
        Me.btnOK.Location = New System.Drawing.Point(303, 353)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(82, 37)
        Me.btnOK.TabIndex = 10
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Image = CType(My.Resources.cancel_32x32, System.Drawing.Image)
        Me.btnCancel.Location = New System.Drawing.Point(391, 353)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(82, 37)
        Me.btnCancel.TabIndex = 11
        Me.btnCancel.Text = "Cancel"
        '
        'btnClearCache
        '
        Me.btnClearCache.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClearCache.Image = CType(resources.GetObject("btnClearCache.Image"), System.Drawing.Image)
        Me.btnClearCache.Location = New System.Drawing.Point(20, 353)
        Me.btnClearCache.Name = "btnClearCache"
        Me.btnClearCache.Size = New System.Drawing.Size(183, 37)
        Me.btnClearCache.TabIndex = 9
        Me.btnClearCache.Text = "Clear local cached data"
        '
        'GroupControl1
        '
        Me.GroupControl1.Controls.Add(Me.chkWalkingMode)
        Me.GroupControl1.Controls.Add(Me.chkAvoidHighways)
        Me.GroupControl1.Location = New System.Drawing.Point(15, 114)
        Me.GroupControl1.Name = "GroupControl1"
        Me.GroupControl1.Size = New System.Drawing.Size(225, 114)
        Me.GroupControl1.TabIndex = 2
        Me.GroupControl1.Text = "Routes"
        '
        'chkWalkingMode
        '
        Me.chkWalkingMode.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.chkWalkingMode.Appearance.Options.UseBackColor = True
        Me.chkWalkingMode.Caption = "Walking mode"
        Me.chkWalkingMode.Checked = False
        Me.chkWalkingMode.Location = New System.Drawing.Point(5, 34)
        Me.chkWalkingMode.Name = "chkWalkingMode"
        Me.chkWalkingMode.Size = New System.Drawing.Size(201, 30)
        Me.chkWalkingMode.TabIndex = 0
        '
        'chkAvoidHighways
        '
        Me.chkAvoidHighways.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.chkAvoidHighways.Appearance.Options.UseBackColor = True
        Me.chkAvoidHighways.Caption = "Avoid highways"
        Me.chkAvoidHighways.Checked = False
        Me.chkAvoidHighways.Location = New System.Drawing.Point(5, 70)
        Me.chkAvoidHighways.Name = "chkAvoidHighways"
        Me.chkAvoidHighways.Size = New System.Drawing.Size(201, 30)
        Me.chkAvoidHighways.TabIndex = 1
        '
        'ddlMapLenguage
        '
        Me.ddlMapLenguage.Location = New System.Drawing.Point(155, 298)
        Me.ddlMapLenguage.Name = "ddlMapLenguage"
        Me.ddlMapLenguage.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ddlMapLenguage.Size = New System.Drawing.Size(185, 20)
        Me.ddlMapLenguage.TabIndex = 8
        '
        'ddlCacheMode
        '
        Me.ddlCacheMode.Location = New System.Drawing.Point(136, 17)
        Me.ddlCacheMode.Name = "ddlCacheMode"
        Me.ddlCacheMode.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ddlCacheMode.Size = New System.Drawing.Size(241, 20)
        Me.ddlCacheMode.TabIndex = 0
        '
        'ddlDefaultMapServer
        '
        Me.ddlDefaultMapServer.Location = New System.Drawing.Point(136, 53)
        Me.ddlDefaultMapServer.Name = "ddlDefaultMapServer"
        Me.ddlDefaultMapServer.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ddlDefaultMapServer.Size = New System.Drawing.Size(241, 20)
        Me.ddlDefaultMapServer.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(13, 50)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(117, 25)
        Me.Label1.TabIndex = 24
        Me.Label1.Text = "Default map server:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkUseChinaMaps
        '
        Me.chkUseChinaMaps.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.chkUseChinaMaps.Appearance.Options.UseBackColor = True
        Me.chkUseChinaMaps.Caption = "Use Google China maps as a map source for Google map types"
        Me.chkUseChinaMaps.Checked = False
        Me.chkUseChinaMaps.Location = New System.Drawing.Point(20, 260)
        Me.chkUseChinaMaps.Name = "chkUseChinaMaps"
        Me.chkUseChinaMaps.Size = New System.Drawing.Size(439, 30)
        Me.chkUseChinaMaps.TabIndex = 7
        '
        'chkGrid
        '
        Me.chkGrid.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.chkGrid.Appearance.Options.UseBackColor = True
        Me.chkGrid.Caption = "Display tiles grid"
        Me.chkGrid.Checked = False
        Me.chkGrid.Location = New System.Drawing.Point(247, 114)
        Me.chkGrid.Name = "chkGrid"
        Me.chkGrid.Size = New System.Drawing.Size(226, 30)
        Me.chkGrid.TabIndex = 3
        '
        'chkUsePlacemarkCache
        '
        Me.chkUsePlacemarkCache.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.chkUsePlacemarkCache.Appearance.Options.UseBackColor = True
        Me.chkUsePlacemarkCache.Caption = "Use placemark cache"
        Me.chkUsePlacemarkCache.Checked = False
        Me.chkUsePlacemarkCache.Location = New System.Drawing.Point(247, 224)
        Me.chkUsePlacemarkCache.Name = "chkUsePlacemarkCache"
        Me.chkUsePlacemarkCache.Size = New System.Drawing.Size(226, 30)
        Me.chkUsePlacemarkCache.TabIndex = 6
        '
        'chkUseGeocoderCache
        '
        Me.chkUseGeocoderCache.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.chkUseGeocoderCache.Appearance.Options.UseBackColor = True
        Me.chkUseGeocoderCache.Caption = "Use geocoder cache"
        Me.chkUseGeocoderCache.Checked = False
        Me.chkUseGeocoderCache.Location = New System.Drawing.Point(247, 186)
        Me.chkUseGeocoderCache.Name = "chkUseGeocoderCache"
        Me.chkUseGeocoderCache.Size = New System.Drawing.Size(226, 30)
        Me.chkUseGeocoderCache.TabIndex = 5
        '
        'chkUseRouteCache
        '
        Me.chkUseRouteCache.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.chkUseRouteCache.Appearance.Options.UseBackColor = True
        Me.chkUseRouteCache.Caption = "Use route cache"
        Me.chkUseRouteCache.Checked = False
        Me.chkUseRouteCache.Location = New System.Drawing.Point(247, 150)
        Me.chkUseRouteCache.Name = "chkUseRouteCache"
        Me.chkUseRouteCache.Size = New System.Drawing.Size(226, 30)
        Me.chkUseRouteCache.TabIndex = 4
        '
        'frmOptions
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(485, 404)
        Me.Controls.Add(Me.ddlDefaultMapServer)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ddlCacheMode)
        Me.Controls.Add(Me.ddlMapLenguage)
        Me.Controls.Add(Me.GroupControl1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.chkUseChinaMaps)
        Me.Controls.Add(Me.chkGrid)
        Me.Controls.Add(Me.chkUsePlacemarkCache)
        Me.Controls.Add(Me.chkUseGeocoderCache)
        Me.Controls.Add(Me.chkUseRouteCache)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnClearCache)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOptions"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Settings"
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl1.ResumeLayout(False)
        CType(Me.ddlMapLenguage.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ddlCacheMode.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ddlDefaultMapServer.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnOK As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents chkUsePlacemarkCache As ucToggleSwitch
    Friend WithEvents chkUseGeocoderCache As ucToggleSwitch
    Friend WithEvents chkUseRouteCache As ucToggleSwitch
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chkGrid As ucToggleSwitch
    Friend WithEvents chkWalkingMode As ucToggleSwitch
    Friend WithEvents chkAvoidHighways As ucToggleSwitch
    Friend WithEvents btnClearCache As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents ddlMapLenguage As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents ddlCacheMode As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents ddlDefaultMapServer As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkUseChinaMaps As ucToggleSwitch
End Class
