<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblProfiles = New System.Windows.Forms.Label()
        Me.lstProfiles = New System.Windows.Forms.ListBox()
        Me.txtProfileName = New System.Windows.Forms.TextBox()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.btnSetCurrent = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.pgProfile = New System.Windows.Forms.PropertyGrid()
        Me.chkLZW = New System.Windows.Forms.CheckBox()
        Me.lblLanguage = New System.Windows.Forms.Label()
        Me.cboLanguage = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'lblProfiles
        '
        Me.lblProfiles.AutoSize = True
        Me.lblProfiles.Location = New System.Drawing.Point(12, 12)
        Me.lblProfiles.Name = "lblProfiles"
        '
        'lstProfiles
        '
        Me.lstProfiles.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstProfiles.Location = New System.Drawing.Point(12, 32)
        Me.lstProfiles.Name = "lstProfiles"
        Me.lstProfiles.Size = New System.Drawing.Size(460, 121)
        '
        'txtProfileName
        '
        Me.txtProfileName.Location = New System.Drawing.Point(12, 164)
        Me.txtProfileName.Name = "txtProfileName"
        Me.txtProfileName.Size = New System.Drawing.Size(300, 20)
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(320, 162)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(152, 24)
        '
        'btnSetCurrent
        '
        Me.btnSetCurrent.Location = New System.Drawing.Point(12, 194)
        Me.btnSetCurrent.Name = "btnSetCurrent"
        Me.btnSetCurrent.Size = New System.Drawing.Size(226, 24)
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(246, 194)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(226, 24)
        '
        'pgProfile
        '
        Me.pgProfile.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pgProfile.Location = New System.Drawing.Point(12, 228)
        Me.pgProfile.Name = "pgProfile"
        Me.pgProfile.Size = New System.Drawing.Size(460, 430)
        '
        'chkLZW
        '
        Me.chkLZW.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkLZW.AutoSize = True
        Me.chkLZW.Location = New System.Drawing.Point(12, 670)
        Me.chkLZW.Name = "chkLZW"
        '
        'lblLanguage
        '
        Me.lblLanguage.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblLanguage.AutoSize = True
        Me.lblLanguage.Location = New System.Drawing.Point(12, 706)
        Me.lblLanguage.Name = "lblLanguage"
        '
        'cboLanguage
        '
        Me.cboLanguage.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cboLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLanguage.Location = New System.Drawing.Point(120, 702)
        Me.cboLanguage.Name = "cboLanguage"
        Me.cboLanguage.Size = New System.Drawing.Size(200, 21)
        '
        'Form1
        '
        Me.ClientSize = New System.Drawing.Size(484, 761)
        Me.Controls.Add(Me.lblProfiles)
        Me.Controls.Add(Me.lstProfiles)
        Me.Controls.Add(Me.txtProfileName)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.btnSetCurrent)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.pgProfile)
        Me.Controls.Add(Me.chkLZW)
        Me.Controls.Add(Me.lblLanguage)
        Me.Controls.Add(Me.cboLanguage)
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblProfiles As System.Windows.Forms.Label
    Friend WithEvents lstProfiles As System.Windows.Forms.ListBox
    Friend WithEvents txtProfileName As System.Windows.Forms.TextBox
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnSetCurrent As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents pgProfile As System.Windows.Forms.PropertyGrid
    Friend WithEvents chkLZW As System.Windows.Forms.CheckBox
    Friend WithEvents lblLanguage As System.Windows.Forms.Label
    Friend WithEvents cboLanguage As System.Windows.Forms.ComboBox
End Class
