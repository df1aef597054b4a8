<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMarkerDataEntry
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container()
        Me.grpLeftTop = New DevExpress.XtraEditors.GroupControl()
        Me.nmbLng = New DevExpress.XtraEditors.SpinEdit()
        Me.nmbLat = New DevExpress.XtraEditors.SpinEdit()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtName = New DevExpress.XtraEditors.TextEdit()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtURL = New DevExpress.XtraEditors.TextEdit()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.pbxIcon = New System.Windows.Forms.PictureBox()
        Me.btnOk = New DevExpress.XtraEditors.SimpleButton()
        Me.btnCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.txtDescription = New DevExpress.XtraEditors.MemoEdit()
        Me.errProvider = New DevExpress.XtraEditors.DXErrorProvider.DXErrorProvider(Me.components)
        CType(Me.grpLeftTop, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpLeftTop.SuspendLayout()
        CType(Me.nmbLng.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nmbLat.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtURL.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbxIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDescription.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.errProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpLeftTop
        '
        Me.grpLeftTop.Controls.Add(Me.nmbLng)
        Me.grpLeftTop.Controls.Add(Me.nmbLat)
        Me.grpLeftTop.Controls.Add(Me.Label2)
        Me.grpLeftTop.Controls.Add(Me.Label1)
        Me.grpLeftTop.Location = New System.Drawing.Point(129, 35)
        Me.grpLeftTop.Name = "grpLeftTop"
        Me.grpLeftTop.Size = New System.Drawing.Size(222, 86)
        Me.grpLeftTop.TabIndex = 1
        Me.grpLeftTop.Text = "Location"
        '
        'nmbLng
        '
        Me.nmbLng.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nmbLng.Location = New System.Drawing.Point(70, 53)
        Me.nmbLng.Name = "nmbLng"
        Me.nmbLng.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.nmbLng.Properties.Mask.EditMask = "000.000###########"
        Me.nmbLng.Size = New System.Drawing.Size(146, 20)
        Me.nmbLng.TabIndex = 1
        '
        'nmbLat
        '
        Me.nmbLat.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nmbLat.Location = New System.Drawing.Point(70, 19)
        Me.nmbLat.Name = "nmbLat"
        Me.nmbLat.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.nmbLat.Properties.Mask.EditMask = "000.000###########"
        Me.nmbLat.Size = New System.Drawing.Size(146, 20)
        Me.nmbLat.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 22)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(46, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Latitude"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 56)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(54, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Longitude"
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(129, 9)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(314, 20)
        Me.txtName.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(88, 9)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(34, 13)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Name"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 121)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(60, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Description"
        '
        'txtURL
        '
        Me.txtURL.Location = New System.Drawing.Point(50, 418)
        Me.txtURL.Name = "txtURL"
        Me.txtURL.Size = New System.Drawing.Size(393, 20)
        Me.txtURL.TabIndex = 3
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 422)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(30, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "URL:"
        '
        'pbxIcon
        '
        Me.pbxIcon.Location = New System.Drawing.Point(12, 12)
        Me.pbxIcon.Name = "pbxIcon"
        Me.pbxIcon.Size = New System.Drawing.Size(70, 65)
        Me.pbxIcon.TabIndex = 6
        Me.pbxIcon.TabStop = False
        '
        'btnOk
        '
        Me.btnOk.Image = My.Resources.Resources.Checkmark
        Me.btnOk.Location = New System.Drawing.Point(263, 454)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(82, 34)
        Me.btnOk.TabIndex = 4
        Me.btnOk.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Image = My.Resources.Resources.Error_Symbol
        Me.btnCancel.Location = New System.Drawing.Point(361, 454)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(82, 34)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "Cancel"
        '
        'txtDescription
        '
        Me.txtDescription.Location = New System.Drawing.Point(15, 140)
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(428, 272)
        Me.txtDescription.TabIndex = 2
        '
        'errProvider
        '
        Me.errProvider.ContainerControl = Me
        '
        'frmMarkerDataEntry
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(458, 500)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtURL)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.pbxIcon)
        Me.Controls.Add(Me.grpLeftTop)
        Me.Controls.Add(Me.txtDescription)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMarkerDataEntry"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Marker"
        CType(Me.grpLeftTop, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpLeftTop.ResumeLayout(False)
        Me.grpLeftTop.PerformLayout()
        CType(Me.nmbLng.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nmbLat.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtURL.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbxIcon, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDescription.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.errProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents grpLeftTop As DevExpress.XtraEditors.GroupControl
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtName As DevExpress.XtraEditors.TextEdit
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtURL As DevExpress.XtraEditors.TextEdit
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents pbxIcon As System.Windows.Forms.PictureBox
    Friend WithEvents btnCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnOk As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents txtDescription As DevExpress.XtraEditors.MemoEdit
    Friend WithEvents nmbLng As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents nmbLat As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents errProvider As DevExpress.XtraEditors.DXErrorProvider.DXErrorProvider
End Class
