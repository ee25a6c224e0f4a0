<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMain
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
        Me.SpcMain = New System.Windows.Forms.SplitContainer()
        Me.CbxView = New System.Windows.Forms.ComboBox()
        Me.BtnAnalyze = New System.Windows.Forms.Button()
        Me.ImageList32 = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageList16 = New System.Windows.Forms.ImageList(Me.components)
        Me.LvPrograms = New InstalledProgramsProject.ListViewEx()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader6 = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader7 = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader8 = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader9 = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader10 = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader11 = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader12 = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader13 = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader14 = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
        CType(Me.SpcMain,System.ComponentModel.ISupportInitialize).BeginInit
        Me.SpcMain.Panel1.SuspendLayout
        Me.SpcMain.Panel2.SuspendLayout
        Me.SpcMain.SuspendLayout
        Me.SuspendLayout
        '
        'SpcMain
        '
        Me.SpcMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SpcMain.Location = New System.Drawing.Point(0, 0)
        Me.SpcMain.Name = "SpcMain"
        Me.SpcMain.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SpcMain.Panel1
        '
        Me.SpcMain.Panel1.Controls.Add(Me.CbxView)
        Me.SpcMain.Panel1.Controls.Add(Me.BtnAnalyze)
        '
        'SpcMain.Panel2
        '
        Me.SpcMain.Panel2.Controls.Add(Me.LvPrograms)
        Me.SpcMain.Size = New System.Drawing.Size(1420, 705)
        Me.SpcMain.SplitterDistance = 38
        Me.SpcMain.TabIndex = 0
        '
        'CbxView
        '
        Me.CbxView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom)  _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.CbxView.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CbxView.FormattingEnabled = true
        Me.CbxView.Items.AddRange(New Object() {"Larges icônes", "Détails", "Petites icônes", "Liste", "Tuiles"})
        Me.CbxView.Location = New System.Drawing.Point(1282, 10)
        Me.CbxView.Name = "CbxView"
        Me.CbxView.Size = New System.Drawing.Size(126, 21)
        Me.CbxView.TabIndex = 1
        '
        'BtnAnalyze
        '
        Me.BtnAnalyze.Location = New System.Drawing.Point(3, 3)
        Me.BtnAnalyze.Name = "BtnAnalyze"
        Me.BtnAnalyze.Size = New System.Drawing.Size(169, 32)
        Me.BtnAnalyze.TabIndex = 0
        Me.BtnAnalyze.Text = "Lancer l'analyse"
        Me.BtnAnalyze.UseVisualStyleBackColor = true
        '
        'ImageList32
        '
        Me.ImageList32.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList32.ImageSize = New System.Drawing.Size(32, 32)
        Me.ImageList32.TransparentColor = System.Drawing.Color.Transparent
        '
        'ImageList16
        '
        Me.ImageList16.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList16.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList16.TransparentColor = System.Drawing.Color.Transparent
        '
        'LvPrograms
        '
        Me.LvPrograms.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader6, Me.ColumnHeader7, Me.ColumnHeader8, Me.ColumnHeader9, Me.ColumnHeader10, Me.ColumnHeader11, Me.ColumnHeader12, Me.ColumnHeader13, Me.ColumnHeader14})
        Me.LvPrograms.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LvPrograms.FullRowSelect = true
        Me.LvPrograms.LargeImageList = Me.ImageList32
        Me.LvPrograms.Location = New System.Drawing.Point(0, 0)
        Me.LvPrograms.Name = "LvPrograms"
        Me.LvPrograms.ShowItemToolTips = true
        Me.LvPrograms.Size = New System.Drawing.Size(1420, 663)
        Me.LvPrograms.SmallImageList = Me.ImageList16
        Me.LvPrograms.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.LvPrograms.TabIndex = 0
        Me.LvPrograms.UseCompatibleStateImageBehavior = false
        Me.LvPrograms.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "DisplayName"
        Me.ColumnHeader1.Width = 207
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "InstallLocation"
        Me.ColumnHeader2.Width = 145
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "EstimatedSize"
        Me.ColumnHeader3.Width = 72
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "InstallDate"
        Me.ColumnHeader4.Width = 73
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "DisplayVersion"
        Me.ColumnHeader5.Width = 83
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "Publisher"
        Me.ColumnHeader6.Width = 73
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "HelpLink"
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.Text = "HelpTelephone"
        '
        'ColumnHeader9
        '
        Me.ColumnHeader9.Text = "URLUpdateInfo"
        '
        'ColumnHeader10
        '
        Me.ColumnHeader10.Text = "URLInfoAbout"
        Me.ColumnHeader10.Width = 87
        '
        'ColumnHeader11
        '
        Me.ColumnHeader11.Text = "UninstallString"
        Me.ColumnHeader11.Width = 109
        '
        'ColumnHeader12
        '
        Me.ColumnHeader12.Text = "Arch"
        Me.ColumnHeader12.Width = 41
        '
        'ColumnHeader13
        '
        Me.ColumnHeader13.Text = "RegistryKeyPath"
        Me.ColumnHeader13.Width = 106
        '
        'ColumnHeader14
        '
        Me.ColumnHeader14.Text = "RegistryKeyName"
        Me.ColumnHeader14.Width = 117
        '
        'FrmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1420, 705)
        Me.Controls.Add(Me.SpcMain)
        Me.Name = "FrmMain"
        Me.Text = "Form1"
        Me.SpcMain.Panel1.ResumeLayout(false)
        Me.SpcMain.Panel2.ResumeLayout(false)
        CType(Me.SpcMain,System.ComponentModel.ISupportInitialize).EndInit
        Me.SpcMain.ResumeLayout(false)
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents SpcMain As System.Windows.Forms.SplitContainer
    Friend WithEvents BtnAnalyze As System.Windows.Forms.Button
    Friend WithEvents LvPrograms As InstalledProgramsProject.ListViewEx
    Friend WithEvents ImageList32 As System.Windows.Forms.ImageList
    Friend WithEvents ImageList16 As System.Windows.Forms.ImageList
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader9 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader10 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader11 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader12 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader13 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader14 As System.Windows.Forms.ColumnHeader
    Friend WithEvents CbxView As System.Windows.Forms.ComboBox

End Class
