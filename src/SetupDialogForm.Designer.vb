<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<Global.System.Runtime.InteropServices.ComVisible(False)> _
Partial Class SetupDialogForm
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.Titre = New System.Windows.Forms.Label()
        Me.Version = New System.Windows.Forms.Label()
        Me.Nord = New System.Windows.Forms.Button()
        Me.Est = New System.Windows.Forms.Button()
        Me.Ouest = New System.Windows.Forms.Button()
        Me.Sud = New System.Windows.Forms.Button()
        Me.Test = New System.Windows.Forms.GroupBox()
        Me.SudEst = New System.Windows.Forms.Button()
        Me.NordEst = New System.Windows.Forms.Button()
        Me.NordOuest = New System.Windows.Forms.Button()
        Me.SudOuest = New System.Windows.Forms.Button()
        Me.LabDate = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Lo1 = New System.Windows.Forms.TextBox()
        Me.Coordonnees = New System.Windows.Forms.GroupBox()
        Me.La4 = New System.Windows.Forms.ComboBox()
        Me.Lo4 = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.La3 = New System.Windows.Forms.TextBox()
        Me.La2 = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.La1 = New System.Windows.Forms.TextBox()
        Me.Latitude = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Lo3 = New System.Windows.Forms.TextBox()
        Me.Lo2 = New System.Windows.Forms.TextBox()
        Me.D1 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.LabHSL = New System.Windows.Forms.TextBox()
        Me.LabPOL = New System.Windows.Forms.TextBox()
        Me.LabJJ = New System.Windows.Forms.TextBox()
        Me.LabGMT = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.CheckTrace = New System.Windows.Forms.CheckBox()
        Me.TextTrace = New System.Windows.Forms.TextBox()
        Me.ButtEfface = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Test.SuspendLayout()
        Me.Coordonnees.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(326, 413)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        '
        'Titre
        '
        Me.Titre.AutoSize = True
        Me.Titre.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Titre.Location = New System.Drawing.Point(12, 12)
        Me.Titre.Name = "Titre"
        Me.Titre.Size = New System.Drawing.Size(227, 18)
        Me.Titre.TabIndex = 7
        Me.Titre.Text = "Fensatia Astro' USB-Guider"
        '
        'Version
        '
        Me.Version.AutoSize = True
        Me.Version.Location = New System.Drawing.Point(247, 16)
        Me.Version.Name = "Version"
        Me.Version.Size = New System.Drawing.Size(40, 13)
        Me.Version.TabIndex = 8
        Me.Version.Text = "v 1.0.7"
        '
        'Nord
        '
        Me.Nord.BackColor = System.Drawing.Color.LightGray
        Me.Nord.Location = New System.Drawing.Point(91, 29)
        Me.Nord.Name = "Nord"
        Me.Nord.Size = New System.Drawing.Size(42, 40)
        Me.Nord.TabIndex = 9
        Me.Nord.Text = "Nord"
        Me.Nord.UseVisualStyleBackColor = False
        '
        'Est
        '
        Me.Est.BackColor = System.Drawing.Color.LightGray
        Me.Est.Location = New System.Drawing.Point(139, 75)
        Me.Est.Name = "Est"
        Me.Est.Size = New System.Drawing.Size(45, 40)
        Me.Est.TabIndex = 10
        Me.Est.Text = "Est"
        Me.Est.UseVisualStyleBackColor = False
        '
        'Ouest
        '
        Me.Ouest.BackColor = System.Drawing.Color.LightGray
        Me.Ouest.Location = New System.Drawing.Point(41, 75)
        Me.Ouest.Name = "Ouest"
        Me.Ouest.Size = New System.Drawing.Size(44, 40)
        Me.Ouest.TabIndex = 11
        Me.Ouest.Text = "Ouest"
        Me.Ouest.UseVisualStyleBackColor = False
        '
        'Sud
        '
        Me.Sud.BackColor = System.Drawing.Color.LightGray
        Me.Sud.Location = New System.Drawing.Point(91, 121)
        Me.Sud.Name = "Sud"
        Me.Sud.Size = New System.Drawing.Size(42, 37)
        Me.Sud.TabIndex = 12
        Me.Sud.Text = "Sud"
        Me.Sud.UseVisualStyleBackColor = False
        '
        'Test
        '
        Me.Test.Controls.Add(Me.SudEst)
        Me.Test.Controls.Add(Me.NordEst)
        Me.Test.Controls.Add(Me.NordOuest)
        Me.Test.Controls.Add(Me.Sud)
        Me.Test.Controls.Add(Me.SudOuest)
        Me.Test.Controls.Add(Me.Ouest)
        Me.Test.Controls.Add(Me.Est)
        Me.Test.Controls.Add(Me.Nord)
        Me.Test.Location = New System.Drawing.Point(253, 75)
        Me.Test.Name = "Test"
        Me.Test.Size = New System.Drawing.Size(223, 170)
        Me.Test.TabIndex = 13
        Me.Test.TabStop = False
        Me.Test.Text = "Test (seulement si ASCOM connecté)"
        '
        'SudEst
        '
        Me.SudEst.BackColor = System.Drawing.Color.LightGray
        Me.SudEst.Location = New System.Drawing.Point(139, 121)
        Me.SudEst.Name = "SudEst"
        Me.SudEst.Size = New System.Drawing.Size(45, 37)
        Me.SudEst.TabIndex = 16
        Me.SudEst.Text = "S-E"
        Me.SudEst.UseVisualStyleBackColor = False
        '
        'NordEst
        '
        Me.NordEst.BackColor = System.Drawing.Color.LightGray
        Me.NordEst.Location = New System.Drawing.Point(139, 29)
        Me.NordEst.Name = "NordEst"
        Me.NordEst.Size = New System.Drawing.Size(45, 40)
        Me.NordEst.TabIndex = 15
        Me.NordEst.Text = "N-E"
        Me.NordEst.UseVisualStyleBackColor = False
        '
        'NordOuest
        '
        Me.NordOuest.BackColor = System.Drawing.Color.LightGray
        Me.NordOuest.Location = New System.Drawing.Point(42, 29)
        Me.NordOuest.Name = "NordOuest"
        Me.NordOuest.Size = New System.Drawing.Size(43, 40)
        Me.NordOuest.TabIndex = 13
        Me.NordOuest.Text = "N-O"
        Me.NordOuest.UseVisualStyleBackColor = False
        '
        'SudOuest
        '
        Me.SudOuest.BackColor = System.Drawing.Color.LightGray
        Me.SudOuest.Location = New System.Drawing.Point(41, 121)
        Me.SudOuest.Name = "SudOuest"
        Me.SudOuest.Size = New System.Drawing.Size(44, 37)
        Me.SudOuest.TabIndex = 14
        Me.SudOuest.Text = "S-O"
        Me.SudOuest.UseVisualStyleBackColor = False
        '
        'LabDate
        '
        Me.LabDate.AutoSize = True
        Me.LabDate.Location = New System.Drawing.Point(301, 16)
        Me.LabDate.Name = "LabDate"
        Me.LabDate.Size = New System.Drawing.Size(65, 13)
        Me.LabDate.TabIndex = 14
        Me.LabDate.Text = "2011/03/22"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(54, 13)
        Me.Label1.TabIndex = 15
        Me.Label1.Text = "Longitude"
        '
        'Lo1
        '
        Me.Lo1.Location = New System.Drawing.Point(10, 32)
        Me.Lo1.Name = "Lo1"
        Me.Lo1.Size = New System.Drawing.Size(37, 20)
        Me.Lo1.TabIndex = 16
        Me.Lo1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Coordonnees
        '
        Me.Coordonnees.Controls.Add(Me.La4)
        Me.Coordonnees.Controls.Add(Me.Lo4)
        Me.Coordonnees.Controls.Add(Me.Label4)
        Me.Coordonnees.Controls.Add(Me.Label5)
        Me.Coordonnees.Controls.Add(Me.La3)
        Me.Coordonnees.Controls.Add(Me.La2)
        Me.Coordonnees.Controls.Add(Me.Label6)
        Me.Coordonnees.Controls.Add(Me.La1)
        Me.Coordonnees.Controls.Add(Me.Latitude)
        Me.Coordonnees.Controls.Add(Me.Label3)
        Me.Coordonnees.Controls.Add(Me.Label2)
        Me.Coordonnees.Controls.Add(Me.Lo3)
        Me.Coordonnees.Controls.Add(Me.Lo2)
        Me.Coordonnees.Controls.Add(Me.D1)
        Me.Coordonnees.Controls.Add(Me.Lo1)
        Me.Coordonnees.Controls.Add(Me.Label1)
        Me.Coordonnees.Location = New System.Drawing.Point(12, 44)
        Me.Coordonnees.Name = "Coordonnees"
        Me.Coordonnees.Size = New System.Drawing.Size(235, 99)
        Me.Coordonnees.TabIndex = 17
        Me.Coordonnees.TabStop = False
        Me.Coordonnees.Text = "Coordonnées"
        '
        'La4
        '
        Me.La4.FormattingEnabled = True
        Me.La4.Items.AddRange(New Object() {"N", "S"})
        Me.La4.Location = New System.Drawing.Point(184, 70)
        Me.La4.Name = "La4"
        Me.La4.Size = New System.Drawing.Size(40, 21)
        Me.La4.TabIndex = 30
        '
        'Lo4
        '
        Me.Lo4.FormattingEnabled = True
        Me.Lo4.Items.AddRange(New Object() {"E", "W"})
        Me.Lo4.Location = New System.Drawing.Point(184, 31)
        Me.Lo4.Name = "Lo4"
        Me.Lo4.Size = New System.Drawing.Size(40, 21)
        Me.Lo4.TabIndex = 29
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(167, 74)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(11, 13)
        Me.Label4.TabIndex = 28
        Me.Label4.Text = "''"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(107, 74)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(9, 13)
        Me.Label5.TabIndex = 27
        Me.Label5.Text = "'"
        '
        'La3
        '
        Me.La3.Location = New System.Drawing.Point(124, 71)
        Me.La3.Name = "La3"
        Me.La3.Size = New System.Drawing.Size(37, 20)
        Me.La3.TabIndex = 26
        Me.La3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'La2
        '
        Me.La2.Location = New System.Drawing.Point(64, 71)
        Me.La2.Name = "La2"
        Me.La2.Size = New System.Drawing.Size(37, 20)
        Me.La2.TabIndex = 25
        Me.La2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(49, 74)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(11, 13)
        Me.Label6.TabIndex = 24
        Me.Label6.Text = "°"
        '
        'La1
        '
        Me.La1.Location = New System.Drawing.Point(10, 71)
        Me.La1.Name = "La1"
        Me.La1.Size = New System.Drawing.Size(37, 20)
        Me.La1.TabIndex = 23
        Me.La1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Latitude
        '
        Me.Latitude.AutoSize = True
        Me.Latitude.Location = New System.Drawing.Point(4, 55)
        Me.Latitude.Name = "Latitude"
        Me.Latitude.Size = New System.Drawing.Size(45, 13)
        Me.Latitude.TabIndex = 22
        Me.Latitude.Text = "Latitude"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(167, 35)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(11, 13)
        Me.Label3.TabIndex = 21
        Me.Label3.Text = "''"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(107, 35)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(9, 13)
        Me.Label2.TabIndex = 20
        Me.Label2.Text = "'"
        '
        'Lo3
        '
        Me.Lo3.Location = New System.Drawing.Point(124, 32)
        Me.Lo3.Name = "Lo3"
        Me.Lo3.Size = New System.Drawing.Size(37, 20)
        Me.Lo3.TabIndex = 19
        Me.Lo3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Lo2
        '
        Me.Lo2.Location = New System.Drawing.Point(64, 32)
        Me.Lo2.Name = "Lo2"
        Me.Lo2.Size = New System.Drawing.Size(37, 20)
        Me.Lo2.TabIndex = 18
        Me.Lo2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'D1
        '
        Me.D1.AutoSize = True
        Me.D1.Location = New System.Drawing.Point(49, 35)
        Me.D1.Name = "D1"
        Me.D1.Size = New System.Drawing.Size(11, 13)
        Me.D1.TabIndex = 17
        Me.D1.Text = "°"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.LabHSL)
        Me.GroupBox1.Controls.Add(Me.LabPOL)
        Me.GroupBox1.Controls.Add(Me.LabJJ)
        Me.GroupBox1.Controls.Add(Me.LabGMT)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 149)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(235, 127)
        Me.GroupBox1.TabIndex = 20
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Heure Sidérale Locale"
        '
        'LabHSL
        '
        Me.LabHSL.Location = New System.Drawing.Point(61, 44)
        Me.LabHSL.Name = "LabHSL"
        Me.LabHSL.Size = New System.Drawing.Size(100, 20)
        Me.LabHSL.TabIndex = 27
        '
        'LabPOL
        '
        Me.LabPOL.Location = New System.Drawing.Point(60, 96)
        Me.LabPOL.Name = "LabPOL"
        Me.LabPOL.Size = New System.Drawing.Size(100, 20)
        Me.LabPOL.TabIndex = 28
        '
        'LabJJ
        '
        Me.LabJJ.Location = New System.Drawing.Point(60, 70)
        Me.LabJJ.Name = "LabJJ"
        Me.LabJJ.Size = New System.Drawing.Size(100, 20)
        Me.LabJJ.TabIndex = 27
        '
        'LabGMT
        '
        Me.LabGMT.Location = New System.Drawing.Point(60, 18)
        Me.LabGMT.Name = "LabGMT"
        Me.LabGMT.Size = New System.Drawing.Size(100, 20)
        Me.LabGMT.TabIndex = 26
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(6, 99)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(38, 13)
        Me.Label10.TabIndex = 25
        Me.Label10.Text = "Polaris"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(6, 19)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(38, 16)
        Me.Label9.TabIndex = 23
        Me.Label9.Text = "GMT"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(6, 45)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(34, 16)
        Me.Label8.TabIndex = 22
        Me.Label8.Text = "HSL"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(6, 71)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(25, 16)
        Me.Label7.TabIndex = 20
        Me.Label7.Text = "JD"
        '
        'PictureBox1
        '
        Me.PictureBox1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox1.Image = My.Resources.Resources.ASCOM
        Me.PictureBox1.Location = New System.Drawing.Point(428, 12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(48, 56)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 2
        Me.PictureBox1.TabStop = False
        '
        'CheckTrace
        '
        Me.CheckTrace.AutoSize = True
        Me.CheckTrace.Location = New System.Drawing.Point(332, 44)
        Me.CheckTrace.Name = "CheckTrace"
        Me.CheckTrace.Size = New System.Drawing.Size(54, 17)
        Me.CheckTrace.TabIndex = 21
        Me.CheckTrace.Text = "Trace"
        Me.CheckTrace.UseVisualStyleBackColor = True
        '
        'TextTrace
        '
        Me.TextTrace.CausesValidation = False
        Me.TextTrace.Location = New System.Drawing.Point(12, 282)
        Me.TextTrace.Multiline = True
        Me.TextTrace.Name = "TextTrace"
        Me.TextTrace.ReadOnly = True
        Me.TextTrace.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextTrace.Size = New System.Drawing.Size(464, 120)
        Me.TextTrace.TabIndex = 22
        '
        'ButtEfface
        '
        Me.ButtEfface.Location = New System.Drawing.Point(22, 409)
        Me.ButtEfface.Name = "ButtEfface"
        Me.ButtEfface.Size = New System.Drawing.Size(114, 29)
        Me.ButtEfface.TabIndex = 23
        Me.ButtEfface.Text = "Effacer"
        Me.ButtEfface.UseVisualStyleBackColor = True
        '
        'SetupDialogForm
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(484, 454)
        Me.Controls.Add(Me.ButtEfface)
        Me.Controls.Add(Me.TextTrace)
        Me.Controls.Add(Me.CheckTrace)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Coordonnees)
        Me.Controls.Add(Me.LabDate)
        Me.Controls.Add(Me.Test)
        Me.Controls.Add(Me.Version)
        Me.Controls.Add(Me.Titre)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SetupDialogForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "UsbGuider Setup"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.Test.ResumeLayout(False)
        Me.Coordonnees.ResumeLayout(False)
        Me.Coordonnees.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Titre As System.Windows.Forms.Label
    Friend WithEvents Version As System.Windows.Forms.Label
    Friend WithEvents Nord As System.Windows.Forms.Button
    Friend WithEvents Est As System.Windows.Forms.Button
    Friend WithEvents Ouest As System.Windows.Forms.Button
    Friend WithEvents Sud As System.Windows.Forms.Button
    Friend WithEvents Test As System.Windows.Forms.GroupBox
    Friend WithEvents NordOuest As System.Windows.Forms.Button
    Friend WithEvents SudEst As System.Windows.Forms.Button
    Friend WithEvents NordEst As System.Windows.Forms.Button
    Friend WithEvents SudOuest As System.Windows.Forms.Button
    Friend WithEvents LabDate As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Lo1 As System.Windows.Forms.TextBox
    Friend WithEvents Coordonnees As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Lo3 As System.Windows.Forms.TextBox
    Friend WithEvents Lo2 As System.Windows.Forms.TextBox
    Friend WithEvents D1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents La3 As System.Windows.Forms.TextBox
    Friend WithEvents La2 As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents La1 As System.Windows.Forms.TextBox
    Friend WithEvents Latitude As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents La4 As System.Windows.Forms.ComboBox
    Friend WithEvents Lo4 As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents LabPOL As System.Windows.Forms.TextBox
    Friend WithEvents LabJJ As System.Windows.Forms.TextBox
    Friend WithEvents LabGMT As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents LabHSL As System.Windows.Forms.TextBox
    Friend WithEvents CheckTrace As System.Windows.Forms.CheckBox
    Private WithEvents TextTrace As System.Windows.Forms.TextBox
    Friend WithEvents ButtEfface As System.Windows.Forms.Button
End Class
