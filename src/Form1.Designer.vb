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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.tbRegLocDefault = New System.Windows.Forms.TextBox()
        Me.rbRegLocDefault = New System.Windows.Forms.RadioButton()
        Me.rbRegLocCustom = New System.Windows.Forms.RadioButton()
        Me.gbRegLocation = New System.Windows.Forms.GroupBox()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnLoadReg = New System.Windows.Forms.Button()
        Me.lblRegLocError = New System.Windows.Forms.Label()
        Me.tbRegLocCustom = New System.Windows.Forms.TextBox()
        Me.lblCount = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.tbAddIP = New System.Windows.Forms.TextBox()
        Me.tbAddComment = New System.Windows.Forms.TextBox()
        Me.tbDate = New System.Windows.Forms.TextBox()
        Me.btnAddNew = New System.Windows.Forms.Button()
        Me.btnBackup = New System.Windows.Forms.Button()
        Me.btnRestore = New System.Windows.Forms.Button()
        Me.lblHoldKey = New System.Windows.Forms.Label()
        Me.lblHoldKeyLeft = New System.Windows.Forms.Label()
        Me.lblHoldKeyRight = New System.Windows.Forms.Label()
        Me.lblHoldScope = New System.Windows.Forms.Label()
        Me.lblholdY = New System.Windows.Forms.Label()
        Me.gbRegLocation.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbRegLocDefault
        '
        Me.tbRegLocDefault.Enabled = False
        Me.tbRegLocDefault.Location = New System.Drawing.Point(138, 18)
        Me.tbRegLocDefault.Name = "tbRegLocDefault"
        Me.tbRegLocDefault.Size = New System.Drawing.Size(200, 23)
        Me.tbRegLocDefault.TabIndex = 1
        Me.tbRegLocDefault.Text = "RemoteDesktop-UserMode-In-TCP"
        '
        'rbRegLocDefault
        '
        Me.rbRegLocDefault.AutoSize = True
        Me.rbRegLocDefault.Checked = True
        Me.rbRegLocDefault.Location = New System.Drawing.Point(8, 21)
        Me.rbRegLocDefault.Name = "rbRegLocDefault"
        Me.rbRegLocDefault.Size = New System.Drawing.Size(126, 19)
        Me.rbRegLocDefault.TabIndex = 3
        Me.rbRegLocDefault.TabStop = True
        Me.rbRegLocDefault.Text = "Default (Port 3389):"
        Me.rbRegLocDefault.UseVisualStyleBackColor = True
        '
        'rbRegLocCustom
        '
        Me.rbRegLocCustom.AutoSize = True
        Me.rbRegLocCustom.Location = New System.Drawing.Point(8, 50)
        Me.rbRegLocCustom.Name = "rbRegLocCustom"
        Me.rbRegLocCustom.Size = New System.Drawing.Size(95, 19)
        Me.rbRegLocCustom.TabIndex = 4
        Me.rbRegLocCustom.Text = "Custom Port:"
        Me.rbRegLocCustom.UseVisualStyleBackColor = True
        '
        'gbRegLocation
        '
        Me.gbRegLocation.Controls.Add(Me.btnSave)
        Me.gbRegLocation.Controls.Add(Me.btnLoadReg)
        Me.gbRegLocation.Controls.Add(Me.lblRegLocError)
        Me.gbRegLocation.Controls.Add(Me.tbRegLocCustom)
        Me.gbRegLocation.Controls.Add(Me.rbRegLocDefault)
        Me.gbRegLocation.Controls.Add(Me.tbRegLocDefault)
        Me.gbRegLocation.Controls.Add(Me.rbRegLocCustom)
        Me.gbRegLocation.Location = New System.Drawing.Point(7, 6)
        Me.gbRegLocation.Name = "gbRegLocation"
        Me.gbRegLocation.Size = New System.Drawing.Size(654, 77)
        Me.gbRegLocation.TabIndex = 5
        Me.gbRegLocation.TabStop = False
        Me.gbRegLocation.Text = "Registry Location:"
        '
        'btnSave
        '
        Me.btnSave.Enabled = False
        Me.btnSave.Location = New System.Drawing.Point(516, 17)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(101, 23)
        Me.btnSave.TabIndex = 7
        Me.btnSave.Text = "Save Changes"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnLoadReg
        '
        Me.btnLoadReg.Location = New System.Drawing.Point(396, 17)
        Me.btnLoadReg.Name = "btnLoadReg"
        Me.btnLoadReg.Size = New System.Drawing.Size(98, 23)
        Me.btnLoadReg.TabIndex = 6
        Me.btnLoadReg.Text = "Load Registry"
        Me.btnLoadReg.UseVisualStyleBackColor = True
        '
        'lblRegLocError
        '
        Me.lblRegLocError.AutoSize = True
        Me.lblRegLocError.Location = New System.Drawing.Point(401, 51)
        Me.lblRegLocError.Name = "lblRegLocError"
        Me.lblRegLocError.Size = New System.Drawing.Size(58, 15)
        Me.lblRegLocError.TabIndex = 6
        Me.lblRegLocError.Text = "Error Msg"
        Me.lblRegLocError.Visible = False
        '
        'tbRegLocCustom
        '
        Me.tbRegLocCustom.Enabled = False
        Me.tbRegLocCustom.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point)
        Me.tbRegLocCustom.Location = New System.Drawing.Point(138, 48)
        Me.tbRegLocCustom.Name = "tbRegLocCustom"
        Me.tbRegLocCustom.Size = New System.Drawing.Size(259, 23)
        Me.tbRegLocCustom.TabIndex = 5
        Me.tbRegLocCustom.Text = "enter custom key location"
        '
        'lblCount
        '
        Me.lblCount.AutoSize = True
        Me.lblCount.Location = New System.Drawing.Point(8, 426)
        Me.lblCount.Name = "lblCount"
        Me.lblCount.Size = New System.Drawing.Size(13, 15)
        Me.lblCount.TabIndex = 6
        Me.lblCount.Text = "0"
        Me.lblCount.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 139)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(14, 15)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "#"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(28, 139)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 15)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "IP Address:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(198, 139)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(64, 15)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Comment:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(520, 139)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(34, 15)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "Date:"
        '
        'tbAddIP
        '
        Me.tbAddIP.Location = New System.Drawing.Point(28, 112)
        Me.tbAddIP.Name = "tbAddIP"
        Me.tbAddIP.Size = New System.Drawing.Size(152, 23)
        Me.tbAddIP.TabIndex = 11
        Me.tbAddIP.Visible = False
        '
        'tbAddComment
        '
        Me.tbAddComment.Location = New System.Drawing.Point(198, 112)
        Me.tbAddComment.Name = "tbAddComment"
        Me.tbAddComment.Size = New System.Drawing.Size(300, 23)
        Me.tbAddComment.TabIndex = 12
        Me.tbAddComment.Visible = False
        '
        'tbDate
        '
        Me.tbDate.Enabled = False
        Me.tbDate.Location = New System.Drawing.Point(518, 112)
        Me.tbDate.Name = "tbDate"
        Me.tbDate.Size = New System.Drawing.Size(74, 23)
        Me.tbDate.TabIndex = 13
        Me.tbDate.Visible = False
        '
        'btnAddNew
        '
        Me.btnAddNew.Location = New System.Drawing.Point(605, 112)
        Me.btnAddNew.Name = "btnAddNew"
        Me.btnAddNew.Size = New System.Drawing.Size(43, 23)
        Me.btnAddNew.TabIndex = 14
        Me.btnAddNew.Text = "Add"
        Me.btnAddNew.UseVisualStyleBackColor = True
        Me.btnAddNew.Visible = False
        '
        'btnBackup
        '
        Me.btnBackup.Location = New System.Drawing.Point(168, 83)
        Me.btnBackup.Name = "btnBackup"
        Me.btnBackup.Size = New System.Drawing.Size(124, 23)
        Me.btnBackup.TabIndex = 15
        Me.btnBackup.Text = "Backup Default Key"
        Me.btnBackup.UseVisualStyleBackColor = True
        '
        'btnRestore
        '
        Me.btnRestore.Location = New System.Drawing.Point(343, 83)
        Me.btnRestore.Name = "btnRestore"
        Me.btnRestore.Size = New System.Drawing.Size(128, 23)
        Me.btnRestore.TabIndex = 16
        Me.btnRestore.Text = "Restore Default Key"
        Me.btnRestore.UseVisualStyleBackColor = True
        '
        'lblHoldKey
        '
        Me.lblHoldKey.AutoSize = True
        Me.lblHoldKey.Location = New System.Drawing.Point(73, 426)
        Me.lblHoldKey.Name = "lblHoldKey"
        Me.lblHoldKey.Size = New System.Drawing.Size(52, 15)
        Me.lblHoldKey.TabIndex = 17
        Me.lblHoldKey.Text = "HoldKey"
        Me.lblHoldKey.Visible = False
        '
        'lblHoldKeyLeft
        '
        Me.lblHoldKeyLeft.AutoSize = True
        Me.lblHoldKeyLeft.Location = New System.Drawing.Point(120, 426)
        Me.lblHoldKeyLeft.Name = "lblHoldKeyLeft"
        Me.lblHoldKeyLeft.Size = New System.Drawing.Size(72, 15)
        Me.lblHoldKeyLeft.TabIndex = 18
        Me.lblHoldKeyLeft.Text = "HoldKeyLeft"
        Me.lblHoldKeyLeft.Visible = False
        '
        'lblHoldKeyRight
        '
        Me.lblHoldKeyRight.AutoSize = True
        Me.lblHoldKeyRight.Location = New System.Drawing.Point(199, 426)
        Me.lblHoldKeyRight.Name = "lblHoldKeyRight"
        Me.lblHoldKeyRight.Size = New System.Drawing.Size(80, 15)
        Me.lblHoldKeyRight.TabIndex = 19
        Me.lblHoldKeyRight.Text = "HoldKeyRight"
        Me.lblHoldKeyRight.Visible = False
        '
        'lblHoldScope
        '
        Me.lblHoldScope.AutoSize = True
        Me.lblHoldScope.Location = New System.Drawing.Point(286, 426)
        Me.lblHoldScope.Name = "lblHoldScope"
        Me.lblHoldScope.Size = New System.Drawing.Size(65, 15)
        Me.lblHoldScope.TabIndex = 20
        Me.lblHoldScope.Text = "HoldScope"
        Me.lblHoldScope.Visible = False
        '
        'lblholdY
        '
        Me.lblholdY.AutoSize = True
        Me.lblholdY.Location = New System.Drawing.Point(28, 426)
        Me.lblholdY.Name = "lblholdY"
        Me.lblholdY.Size = New System.Drawing.Size(13, 15)
        Me.lblholdY.TabIndex = 21
        Me.lblholdY.Text = "y"
        Me.lblholdY.Visible = False
        '
        'Form1
        '
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(663, 450)
        Me.Controls.Add(Me.lblholdY)
        Me.Controls.Add(Me.lblHoldScope)
        Me.Controls.Add(Me.lblHoldKeyRight)
        Me.Controls.Add(Me.lblHoldKeyLeft)
        Me.Controls.Add(Me.lblHoldKey)
        Me.Controls.Add(Me.btnRestore)
        Me.Controls.Add(Me.btnBackup)
        Me.Controls.Add(Me.btnAddNew)
        Me.Controls.Add(Me.tbDate)
        Me.Controls.Add(Me.tbAddComment)
        Me.Controls.Add(Me.tbAddIP)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lblCount)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.gbRegLocation)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SekurAliro"
        Me.gbRegLocation.ResumeLayout(False)
        Me.gbRegLocation.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tbRegLocDefault As TextBox
    Friend WithEvents rbRegLocDefault As RadioButton
    Friend WithEvents rbRegLocCustom As RadioButton
    Friend WithEvents gbRegLocation As GroupBox
    Friend WithEvents tbRegLocCustom As TextBox
    Friend WithEvents btnLoadReg As Button
    Friend WithEvents lblRegLocError As Label
    Friend WithEvents lblCount As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents btnSave As Button
    Friend WithEvents tbAddIP As TextBox
    Friend WithEvents tbAddComment As TextBox
    Friend WithEvents tbDate As TextBox
    Friend WithEvents btnAddNew As Button
    Friend WithEvents btnBackup As Button
    Friend WithEvents btnRestore As Button
    Friend WithEvents lblHoldKey As Label
    Friend WithEvents lblHoldKeyLeft As Label
    Friend WithEvents lblHoldKeyRight As Label
    Friend WithEvents lblHoldScope As Label
    Friend WithEvents lblholdY As Label
End Class
