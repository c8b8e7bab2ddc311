Imports System
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormMain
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
      Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMain))
      Me.HttpLabel = New System.Windows.Forms.Label()
      Me.HttpTextBox = New System.Windows.Forms.TextBox()
      Me.Browse = New System.Windows.Forms.Button()
      Me.OverwriteCheckBox = New System.Windows.Forms.CheckBox()
      Me.CheckSimulateUpload = New System.Windows.Forms.CheckBox()
      Me.CmdLineOptions = New System.Windows.Forms.ContextMenuStrip(Me.components)
      Me.FullpathFilenameHttpServerURLtestresumeoverwriteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
      Me.CommandLineOptionsHttpServerFileUploadexefullpathFilenameHttpServerURLtestresumeoverwriteToolStripMenuItem = New System.Windows.Forms.ToolStripComboBox()
      Me.CmdLineOptions.SuspendLayout()
      Me.SuspendLayout()
      '
      'HttpLabel
      '
      Me.HttpLabel.AutoSize = True
      Me.HttpLabel.BackColor = System.Drawing.Color.Transparent
      Me.HttpLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.HttpLabel.ForeColor = System.Drawing.Color.LightGoldenrodYellow
      Me.HttpLabel.Location = New System.Drawing.Point(3, 11)
      Me.HttpLabel.Name = "HttpLabel"
      Me.HttpLabel.Size = New System.Drawing.Size(115, 16)
      Me.HttpLabel.TabIndex = 0
      Me.HttpLabel.Text = "HttpServer site:"
      '
      'HttpTextBox
      '
      Me.HttpTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.HttpTextBox.BackColor = System.Drawing.SystemColors.Menu
      Me.HttpTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.HttpTextBox.ForeColor = System.Drawing.Color.Blue
      Me.HttpTextBox.Location = New System.Drawing.Point(130, 7)
      Me.HttpTextBox.Name = "HttpTextBox"
      Me.HttpTextBox.Size = New System.Drawing.Size(489, 26)
      Me.HttpTextBox.TabIndex = 1
      Me.HttpTextBox.Text = "http://localhost:51000"
      '
      'Browse
      '
      Me.Browse.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.Browse.Location = New System.Drawing.Point(445, 48)
      Me.Browse.Name = "Browse"
      Me.Browse.Size = New System.Drawing.Size(174, 29)
      Me.Browse.TabIndex = 2
      Me.Browse.Text = "Browse for a file..."
      Me.Browse.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
      Me.Browse.UseVisualStyleBackColor = True
      '
      'OverwriteCheckBox
      '
      Me.OverwriteCheckBox.AutoSize = True
      Me.OverwriteCheckBox.BackColor = System.Drawing.Color.Transparent
      Me.OverwriteCheckBox.Checked = True
      Me.OverwriteCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
      Me.OverwriteCheckBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.OverwriteCheckBox.ForeColor = System.Drawing.Color.DarkOrange
      Me.OverwriteCheckBox.Location = New System.Drawing.Point(7, 54)
      Me.OverwriteCheckBox.Name = "OverwriteCheckBox"
      Me.OverwriteCheckBox.Size = New System.Drawing.Size(184, 22)
      Me.OverwriteCheckBox.TabIndex = 3
      Me.OverwriteCheckBox.Text = "Overwrite remote file"
      Me.OverwriteCheckBox.UseVisualStyleBackColor = False
      '
      'CheckSimulateUpload
      '
      Me.CheckSimulateUpload.AutoSize = True
      Me.CheckSimulateUpload.BackColor = System.Drawing.Color.Transparent
      Me.CheckSimulateUpload.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.CheckSimulateUpload.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
      Me.CheckSimulateUpload.Location = New System.Drawing.Point(7, 33)
      Me.CheckSimulateUpload.Name = "CheckSimulateUpload"
      Me.CheckSimulateUpload.Size = New System.Drawing.Size(118, 22)
      Me.CheckSimulateUpload.TabIndex = 4
      Me.CheckSimulateUpload.Text = "Testing only"
      Me.CheckSimulateUpload.UseVisualStyleBackColor = False
      '
      'CmdLineOptions
      '
      Me.CmdLineOptions.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FullpathFilenameHttpServerURLtestresumeoverwriteToolStripMenuItem, Me.CommandLineOptionsHttpServerFileUploadexefullpathFilenameHttpServerURLtestresumeoverwriteToolStripMenuItem})
      Me.CmdLineOptions.Name = "CmdLineOptions"
      Me.CmdLineOptions.Size = New System.Drawing.Size(791, 75)
      '
      'FullpathFilenameHttpServerURLtestresumeoverwriteToolStripMenuItem
      '
      Me.FullpathFilenameHttpServerURLtestresumeoverwriteToolStripMenuItem.ForeColor = System.Drawing.Color.Blue
      Me.FullpathFilenameHttpServerURLtestresumeoverwriteToolStripMenuItem.Image = My.Resources.Resources.BackgroundBlue
      Me.FullpathFilenameHttpServerURLtestresumeoverwriteToolStripMenuItem.Name = "FullpathFilenameHttpServerURLtestresumeoverwriteToolStripMenuItem"
      Me.FullpathFilenameHttpServerURLtestresumeoverwriteToolStripMenuItem.ShowShortcutKeys = False
      Me.FullpathFilenameHttpServerURLtestresumeoverwriteToolStripMenuItem.Size = New System.Drawing.Size(790, 22)
      Me.FullpathFilenameHttpServerURLtestresumeoverwriteToolStripMenuItem.Text = "Command line options: HttpServerFileUpload.exe <fullpath filename> <HttpServer UR" & _
    "L> [<newFilename>] [ /test | /resume | /overwrite ]"
      '
      'CommandLineOptionsHttpServerFileUploadexefullpathFilenameHttpServerURLtestresumeoverwriteToolStripMenuItem
      '
      Me.CommandLineOptionsHttpServerFileUploadexefullpathFilenameHttpServerURLtestresumeoverwriteToolStripMenuItem.Items.AddRange(New Object() {"(1) HttpServerFileUpload.exe ""c:\reposit\AllDoc v2.zip"" ""http://mydom.httpserver.com:8080"" /o" & _
            "verwrite", "(2) HttpServerFileUpload.exe ""c:\reposit\BigData.iso"" ""http://mydom.httpserver.com:8080"" /resume", "(3) HttpServerFileUpload.exe ""c:\reposit\BenchVideo.mp4"" ""http://mydom.httpserver.com:8080"" /" & _
            "test", "(4) HttpServerFileUpload.exe ""c:\reposit\AllDoc v2.zip"" ""http://mydom.httpserver.com:8080"" ""AllDoc v2" & _
            "_new.zip"""})
      Me.CommandLineOptionsHttpServerFileUploadexefullpathFilenameHttpServerURLtestresumeoverwriteToolStripMenuItem.Name = "CommandLineOptionsHttpServerFileUploadexefullpathFilenameHttpServerURLtestresumeo" & _
    "verwriteToolStripMenuItem"
      Me.CommandLineOptionsHttpServerFileUploadexefullpathFilenameHttpServerURLtestresumeoverwriteToolStripMenuItem.Size = New System.Drawing.Size(693, 23)
      Me.CommandLineOptionsHttpServerFileUploadexefullpathFilenameHttpServerURLtestresumeoverwriteToolStripMenuItem.Tag = ""
      Me.CommandLineOptionsHttpServerFileUploadexefullpathFilenameHttpServerURLtestresumeoverwriteToolStripMenuItem.Text = "(1) HttpServerFileUpload.exe ""c:\reposit\AllDoc v2.zip"" ""http://mydom.httpserver.co" & _
    "m:8080"" /overwrite"
      '
      'FormMain
      '
      Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
      Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
      Me.BackgroundImage = My.Resources.Resources.Background
      Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
      Me.ClientSize = New System.Drawing.Size(623, 83)
      Me.ContextMenuStrip = Me.CmdLineOptions
      Me.Controls.Add(Me.CheckSimulateUpload)
      Me.Controls.Add(Me.OverwriteCheckBox)
      Me.Controls.Add(Me.Browse)
      Me.Controls.Add(Me.HttpTextBox)
      Me.Controls.Add(Me.HttpLabel)
      Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
      Me.MaximizeBox = False
      Me.MinimizeBox = False
      Me.Name = "FormMain"
      Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
      Me.Text = "HttpServer File Uploader (c) 2020"
      Me.TransparencyKey = System.Drawing.Color.Navy
      Me.CmdLineOptions.ResumeLayout(False)
      Me.ResumeLayout(False)
      Me.PerformLayout()

   End Sub
   Friend WithEvents HttpLabel As System.Windows.Forms.Label
   Friend WithEvents HttpTextBox As System.Windows.Forms.TextBox
   Friend WithEvents Browse As System.Windows.Forms.Button
   Friend WithEvents OverwriteCheckBox As System.Windows.Forms.CheckBox
   Friend WithEvents CheckSimulateUpload As System.Windows.Forms.CheckBox
   Friend WithEvents CmdLineOptions As System.Windows.Forms.ContextMenuStrip
   Friend WithEvents FullpathFilenameHttpServerURLtestresumeoverwriteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
   Friend WithEvents CommandLineOptionsHttpServerFileUploadexefullpathFilenameHttpServerURLtestresumeoverwriteToolStripMenuItem As System.Windows.Forms.ToolStripComboBox

End Class
