<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class calc_debit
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(calc_debit))
        Me.Debit = New System.Windows.Forms.TextBox()
        Me.Taille = New System.Windows.Forms.TextBox()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel2 = New System.Windows.Forms.LinkLabel()
        Me.TailleMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TestToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DVDToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.DVDToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.VToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WattvToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MicroHDToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.FormatVideo = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MP4ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AVIToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DIVXXVIDToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MKVToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BitsPerPixel = New System.Windows.Forms.TextBox()
        Me.LinkLabel3 = New System.Windows.Forms.LinkLabel()
        Me.TailleMenu.SuspendLayout()
        Me.FormatVideo.SuspendLayout()
        Me.SuspendLayout()
        '
        'Debit
        '
        Me.Debit.Location = New System.Drawing.Point(132, 15)
        Me.Debit.Name = "Debit"
        Me.Debit.Size = New System.Drawing.Size(100, 20)
        Me.Debit.TabIndex = 0
        '
        'Taille
        '
        Me.Taille.Location = New System.Drawing.Point(132, 41)
        Me.Taille.Name = "Taille"
        Me.Taille.Size = New System.Drawing.Size(100, 20)
        Me.Taille.TabIndex = 0
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Location = New System.Drawing.Point(13, 18)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(66, 13)
        Me.LinkLabel1.TabIndex = 1
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "Débit binaire"
        '
        'LinkLabel2
        '
        Me.LinkLabel2.AutoSize = True
        Me.LinkLabel2.ContextMenuStrip = Me.TailleMenu
        Me.LinkLabel2.Location = New System.Drawing.Point(13, 44)
        Me.LinkLabel2.Name = "LinkLabel2"
        Me.LinkLabel2.Size = New System.Drawing.Size(65, 13)
        Me.LinkLabel2.TabIndex = 1
        Me.LinkLabel2.TabStop = True
        Me.LinkLabel2.Text = "Taille en Mo"
        '
        'TailleMenu
        '
        Me.TailleMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TestToolStripMenuItem, Me.MoToolStripMenuItem, Me.DVDToolStripMenuItem1, Me.DVDToolStripMenuItem, Me.ToolStripMenuItem1, Me.VToolStripMenuItem, Me.WattvToolStripMenuItem, Me.MicroHDToolStripMenuItem})
        Me.TailleMenu.Name = "TailleMenu"
        Me.TailleMenu.Size = New System.Drawing.Size(123, 164)
        '
        'TestToolStripMenuItem
        '
        Me.TestToolStripMenuItem.Name = "TestToolStripMenuItem"
        Me.TestToolStripMenuItem.Size = New System.Drawing.Size(122, 22)
        Me.TestToolStripMenuItem.Text = "700 Mo"
        '
        'MoToolStripMenuItem
        '
        Me.MoToolStripMenuItem.Name = "MoToolStripMenuItem"
        Me.MoToolStripMenuItem.Size = New System.Drawing.Size(122, 22)
        Me.MoToolStripMenuItem.Text = "800 Mo"
        '
        'DVDToolStripMenuItem1
        '
        Me.DVDToolStripMenuItem1.Name = "DVDToolStripMenuItem1"
        Me.DVDToolStripMenuItem1.Size = New System.Drawing.Size(122, 22)
        Me.DVDToolStripMenuItem1.Text = "1/3 DVD"
        '
        'DVDToolStripMenuItem
        '
        Me.DVDToolStripMenuItem.Name = "DVDToolStripMenuItem"
        Me.DVDToolStripMenuItem.Size = New System.Drawing.Size(122, 22)
        Me.DVDToolStripMenuItem.Text = "DVD"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(119, 6)
        '
        'VToolStripMenuItem
        '
        Me.VToolStripMenuItem.Name = "VToolStripMenuItem"
        Me.VToolStripMenuItem.Size = New System.Drawing.Size(122, 22)
        Me.VToolStripMenuItem.Text = "Vimeo"
        '
        'WattvToolStripMenuItem
        '
        Me.WattvToolStripMenuItem.Name = "WattvToolStripMenuItem"
        Me.WattvToolStripMenuItem.Size = New System.Drawing.Size(122, 22)
        Me.WattvToolStripMenuItem.Text = "Wat.tv"
        '
        'MicroHDToolStripMenuItem
        '
        Me.MicroHDToolStripMenuItem.Name = "MicroHDToolStripMenuItem"
        Me.MicroHDToolStripMenuItem.Size = New System.Drawing.Size(122, 22)
        Me.MicroHDToolStripMenuItem.Text = "microHD"
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.OK_Button.Location = New System.Drawing.Point(16, 92)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Cancel_Button.Location = New System.Drawing.Point(165, 92)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Annuler"
        '
        'FormatVideo
        '
        Me.FormatVideo.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MP4ToolStripMenuItem, Me.AVIToolStripMenuItem, Me.DIVXXVIDToolStripMenuItem, Me.MKVToolStripMenuItem})
        Me.FormatVideo.Name = "FormatVideo"
        Me.FormatVideo.Size = New System.Drawing.Size(130, 92)
        '
        'MP4ToolStripMenuItem
        '
        Me.MP4ToolStripMenuItem.Name = "MP4ToolStripMenuItem"
        Me.MP4ToolStripMenuItem.Size = New System.Drawing.Size(129, 22)
        Me.MP4ToolStripMenuItem.Tag = "0"
        Me.MP4ToolStripMenuItem.Text = "MP4"
        '
        'AVIToolStripMenuItem
        '
        Me.AVIToolStripMenuItem.Name = "AVIToolStripMenuItem"
        Me.AVIToolStripMenuItem.Size = New System.Drawing.Size(129, 22)
        Me.AVIToolStripMenuItem.Tag = "1"
        Me.AVIToolStripMenuItem.Text = "AVI"
        '
        'DIVXXVIDToolStripMenuItem
        '
        Me.DIVXXVIDToolStripMenuItem.Name = "DIVXXVIDToolStripMenuItem"
        Me.DIVXXVIDToolStripMenuItem.Size = New System.Drawing.Size(129, 22)
        Me.DIVXXVIDToolStripMenuItem.Tag = "2"
        Me.DIVXXVIDToolStripMenuItem.Text = "DIVX/XVID"
        '
        'MKVToolStripMenuItem
        '
        Me.MKVToolStripMenuItem.Name = "MKVToolStripMenuItem"
        Me.MKVToolStripMenuItem.Size = New System.Drawing.Size(129, 22)
        Me.MKVToolStripMenuItem.Tag = "3"
        Me.MKVToolStripMenuItem.Text = "MKV"
        '
        'BitsPerPixel
        '
        Me.BitsPerPixel.Location = New System.Drawing.Point(132, 66)
        Me.BitsPerPixel.Name = "BitsPerPixel"
        Me.BitsPerPixel.Size = New System.Drawing.Size(100, 20)
        Me.BitsPerPixel.TabIndex = 2
        Me.BitsPerPixel.Visible = False
        '
        'LinkLabel3
        '
        Me.LinkLabel3.AutoSize = True
        Me.LinkLabel3.Location = New System.Drawing.Point(14, 69)
        Me.LinkLabel3.Name = "LinkLabel3"
        Me.LinkLabel3.Size = New System.Drawing.Size(113, 13)
        Me.LinkLabel3.TabIndex = 1
        Me.LinkLabel3.TabStop = True
        Me.LinkLabel3.Text = "ratio Bits/(Pixel*Frame)"
        '
        'calc_debit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(241, 120)
        Me.Controls.Add(Me.LinkLabel2)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.BitsPerPixel)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.LinkLabel3)
        Me.Controls.Add(Me.Taille)
        Me.Controls.Add(Me.Debit)
        Me.Controls.Add(Me.Cancel_Button)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "calc_debit"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Débit/Taille"
        Me.TailleMenu.ResumeLayout(False)
        Me.FormatVideo.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Debit As System.Windows.Forms.TextBox
    Friend WithEvents Taille As System.Windows.Forms.TextBox
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel2 As System.Windows.Forms.LinkLabel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents TailleMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents TestToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DVDToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents VToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DVDToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WattvToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FormatVideo As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MP4ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DIVXXVIDToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AVIToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MKVToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents MicroHDToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BitsPerPixel As System.Windows.Forms.TextBox
    Friend WithEvents LinkLabel3 As System.Windows.Forms.LinkLabel

End Class
