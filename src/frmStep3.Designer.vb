<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStep3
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStep3))
        Me.btnNext = New System.Windows.Forms.Button()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.spData = New System.IO.Ports.SerialPort(Me.components)
        Me.lblWaiting = New System.Windows.Forms.Label()
        Me.txtPileList = New System.Windows.Forms.TextBox()
        Me.chkIncludeDirectory = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'btnNext
        '
        Me.btnNext.Location = New System.Drawing.Point(217, 355)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(156, 46)
        Me.btnNext.TabIndex = 12
        Me.btnNext.Text = "&Close"
        Me.btnNext.UseVisualStyleBackColor = True
        '
        'lblTitle
        '
        Me.lblTitle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTitle.Location = New System.Drawing.Point(12, 9)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(585, 63)
        Me.lblTitle.TabIndex = 11
        Me.lblTitle.Text = "Welcome to the Telmevan PDM Data Downloader"
        '
        'spData
        '
        '
        'lblWaiting
        '
        Me.lblWaiting.AutoSize = True
        Me.lblWaiting.Location = New System.Drawing.Point(66, 72)
        Me.lblWaiting.Name = "lblWaiting"
        Me.lblWaiting.Size = New System.Drawing.Size(120, 17)
        Me.lblWaiting.TabIndex = 14
        Me.lblWaiting.Text = "Waiting for data..."
        '
        'txtPileList
        '
        Me.txtPileList.Location = New System.Drawing.Point(15, 133)
        Me.txtPileList.Multiline = True
        Me.txtPileList.Name = "txtPileList"
        Me.txtPileList.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtPileList.Size = New System.Drawing.Size(582, 202)
        Me.txtPileList.TabIndex = 15
        '
        'chkIncludeDirectory
        '
        Me.chkIncludeDirectory.AutoSize = True
        Me.chkIncludeDirectory.Location = New System.Drawing.Point(13, 100)
        Me.chkIncludeDirectory.Name = "chkIncludeDirectory"
        Me.chkIncludeDirectory.Size = New System.Drawing.Size(297, 21)
        Me.chkIncludeDirectory.TabIndex = 16
        Me.chkIncludeDirectory.Text = "Append Directory to Top of Each PDM File"
        Me.chkIncludeDirectory.UseVisualStyleBackColor = True
        '
        'frmStep3
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(609, 426)
        Me.ControlBox = False
        Me.Controls.Add(Me.chkIncludeDirectory)
        Me.Controls.Add(Me.txtPileList)
        Me.Controls.Add(Me.lblWaiting)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.lblTitle)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmStep3"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Download and Save PDM Data..."
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents spData As System.IO.Ports.SerialPort
    Friend WithEvents lblWaiting As System.Windows.Forms.Label
    Friend WithEvents txtPileList As System.Windows.Forms.TextBox
    Friend WithEvents chkIncludeDirectory As System.Windows.Forms.CheckBox
End Class
