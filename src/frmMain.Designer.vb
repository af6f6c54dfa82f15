<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Me.lblFilename = New System.Windows.Forms.Label()
        Me.txtHstFilename = New System.Windows.Forms.TextBox()
        Me.butSwap = New System.Windows.Forms.Button()
        Me.txtOldPlanetID = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtNewPlanetID = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.SuspendLayout()
        '
        'lblFilename
        '
        Me.lblFilename.AutoSize = True
        Me.lblFilename.Location = New System.Drawing.Point(11, 28)
        Me.lblFilename.Name = "lblFilename"
        Me.lblFilename.Size = New System.Drawing.Size(69, 13)
        Me.lblFilename.TabIndex = 0
        Me.lblFilename.Text = ".hst Filename"
        '
        'txtHstFilename
        '
        Me.txtHstFilename.Location = New System.Drawing.Point(85, 25)
        Me.txtHstFilename.Name = "txtHstFilename"
        Me.txtHstFilename.Size = New System.Drawing.Size(497, 20)
        Me.txtHstFilename.TabIndex = 1
        Me.txtHstFilename.Text = "C:\Documents and Settings\User\Desktop\noencrel\test.hst"
        '
        'butSwap
        '
        Me.butSwap.Location = New System.Drawing.Point(14, 103)
        Me.butSwap.Name = "butSwap"
        Me.butSwap.Size = New System.Drawing.Size(75, 23)
        Me.butSwap.TabIndex = 2
        Me.butSwap.Text = "Swap"
        Me.butSwap.UseVisualStyleBackColor = True
        '
        'txtOldPlanetID
        '
        Me.txtOldPlanetID.Location = New System.Drawing.Point(85, 51)
        Me.txtOldPlanetID.Name = "txtOldPlanetID"
        Me.txtOldPlanetID.Size = New System.Drawing.Size(38, 20)
        Me.txtOldPlanetID.TabIndex = 4
        Me.txtOldPlanetID.Text = "8"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(11, 54)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(70, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Old Planet ID"
        '
        'txtNewPlanetID
        '
        Me.txtNewPlanetID.Location = New System.Drawing.Point(85, 77)
        Me.txtNewPlanetID.Name = "txtNewPlanetID"
        Me.txtNewPlanetID.Size = New System.Drawing.Size(38, 20)
        Me.txtNewPlanetID.TabIndex = 6
        Me.txtNewPlanetID.Text = "22"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(11, 80)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(76, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "New Planet ID"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(621, 24)
        Me.MenuStrip1.TabIndex = 7
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(621, 273)
        Me.Controls.Add(Me.txtNewPlanetID)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtOldPlanetID)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.butSwap)
        Me.Controls.Add(Me.txtHstFilename)
        Me.Controls.Add(Me.lblFilename)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmMain"
        Me.Text = "Stars Planet Swapper"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblFilename As System.Windows.Forms.Label
    Friend WithEvents txtHstFilename As System.Windows.Forms.TextBox
    Friend WithEvents butSwap As System.Windows.Forms.Button
    Friend WithEvents txtOldPlanetID As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtNewPlanetID As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip

End Class
