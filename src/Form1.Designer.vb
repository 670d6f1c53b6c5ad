<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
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

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.ChoseUrtClient = New System.Windows.Forms.OpenFileDialog()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.ChoseNewGame = New System.Windows.Forms.Button()
        Me.LaunchGame = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.textbox = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'ChoseUrtClient
        '
        Me.ChoseUrtClient.DefaultExt = "exe"
        Me.ChoseUrtClient.FileName = "ioUrbanTerror.exe"
        Me.ChoseUrtClient.Filter = "Urt Client |*.exe"
        '
        'Cancel
        '
        Me.Cancel.Location = New System.Drawing.Point(12, 87)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(90, 27)
        Me.Cancel.TabIndex = 0
        Me.Cancel.Text = "Cancel"
        Me.Cancel.UseVisualStyleBackColor = True
        '
        'ChoseNewGame
        '
        Me.ChoseNewGame.Location = New System.Drawing.Point(125, 87)
        Me.ChoseNewGame.Name = "ChoseNewGame"
        Me.ChoseNewGame.Size = New System.Drawing.Size(136, 27)
        Me.ChoseNewGame.TabIndex = 1
        Me.ChoseNewGame.Text = "Chose a new game"
        Me.ChoseNewGame.UseVisualStyleBackColor = True
        '
        'LaunchGame
        '
        Me.LaunchGame.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.LaunchGame.Location = New System.Drawing.Point(281, 87)
        Me.LaunchGame.Name = "LaunchGame"
        Me.LaunchGame.Size = New System.Drawing.Size(143, 27)
        Me.LaunchGame.TabIndex = 2
        Me.LaunchGame.Text = "Launch Urban Terror"
        Me.LaunchGame.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(25, 23)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(175, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Enter Ip:port to connect to a server:"
        '
        'textbox
        '
        Me.textbox.Location = New System.Drawing.Point(28, 50)
        Me.textbox.Name = "textbox"
        Me.textbox.Size = New System.Drawing.Size(381, 20)
        Me.textbox.TabIndex = 4
        Me.textbox.Text = "IP:port…"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(436, 132)
        Me.Controls.Add(Me.textbox)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.LaunchGame)
        Me.Controls.Add(Me.ChoseNewGame)
        Me.Controls.Add(Me.Cancel)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form1"
        Me.Text = "Urt Laucher Settings"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ChoseUrtClient As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Cancel As System.Windows.Forms.Button
    Friend WithEvents ChoseNewGame As System.Windows.Forms.Button
    Friend WithEvents LaunchGame As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents textbox As System.Windows.Forms.TextBox

End Class
