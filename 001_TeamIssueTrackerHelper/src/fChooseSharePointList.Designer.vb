<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fChooseSharePointList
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
        Me.lblSite = New System.Windows.Forms.Label
        Me.txtSiteURL = New System.Windows.Forms.TextBox
        Me.cmdConnect = New System.Windows.Forms.Button
        Me.lblLists = New System.Windows.Forms.Label
        Me.lvLists = New System.Windows.Forms.ListView
        Me.colList = New System.Windows.Forms.ColumnHeader
        Me.lblWarning = New System.Windows.Forms.Label
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblSite
        '
        Me.lblSite.AutoSize = True
        Me.lblSite.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSite.Location = New System.Drawing.Point(9, 9)
        Me.lblSite.Name = "lblSite"
        Me.lblSite.Size = New System.Drawing.Size(246, 13)
        Me.lblSite.TabIndex = 0
        Me.lblSite.Text = "SharePoint site URL (e.g. http://server/site)"
        '
        'txtSiteURL
        '
        Me.txtSiteURL.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSiteURL.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSiteURL.Location = New System.Drawing.Point(12, 28)
        Me.txtSiteURL.Name = "txtSiteURL"
        Me.txtSiteURL.Size = New System.Drawing.Size(366, 21)
        Me.txtSiteURL.TabIndex = 1
        '
        'cmdConnect
        '
        Me.cmdConnect.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdConnect.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdConnect.Location = New System.Drawing.Point(384, 25)
        Me.cmdConnect.Name = "cmdConnect"
        Me.cmdConnect.Size = New System.Drawing.Size(88, 27)
        Me.cmdConnect.TabIndex = 2
        Me.cmdConnect.Text = "C&onnect"
        Me.cmdConnect.UseVisualStyleBackColor = True
        '
        'lblLists
        '
        Me.lblLists.AutoSize = True
        Me.lblLists.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLists.Location = New System.Drawing.Point(9, 62)
        Me.lblLists.Name = "lblLists"
        Me.lblLists.Size = New System.Drawing.Size(101, 13)
        Me.lblLists.TabIndex = 3
        Me.lblLists.Text = "Lists of the site"
        '
        'lvLists
        '
        Me.lvLists.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvLists.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colList})
        Me.lvLists.FullRowSelect = True
        Me.lvLists.HideSelection = False
        Me.lvLists.Location = New System.Drawing.Point(12, 81)
        Me.lvLists.MultiSelect = False
        Me.lvLists.Name = "lvLists"
        Me.lvLists.Size = New System.Drawing.Size(460, 200)
        Me.lvLists.TabIndex = 4
        Me.lvLists.UseCompatibleStateImageBehavior = False
        Me.lvLists.View = System.Windows.Forms.View.Details
        '
        'colList
        '
        Me.colList.Text = "List"
        Me.colList.Width = 430
        '
        'lblWarning
        '
        Me.lblWarning.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblWarning.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblWarning.Location = New System.Drawing.Point(9, 288)
        Me.lblWarning.Name = "lblWarning"
        Me.lblWarning.Size = New System.Drawing.Size(463, 40)
        Me.lblWarning.TabIndex = 5
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(266, 331)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(100, 28)
        Me.cmdOK.TabIndex = 6
        Me.cmdOK.Text = "&OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.Location = New System.Drawing.Point(372, 331)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 28)
        Me.cmdCancel.TabIndex = 7
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'fChooseSharePointList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(484, 369)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.lblWarning)
        Me.Controls.Add(Me.lvLists)
        Me.Controls.Add(Me.lblLists)
        Me.Controls.Add(Me.cmdConnect)
        Me.Controls.Add(Me.txtSiteURL)
        Me.Controls.Add(Me.lblSite)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fChooseSharePointList"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Choose a SharePoint List"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblSite As System.Windows.Forms.Label
    Friend WithEvents txtSiteURL As System.Windows.Forms.TextBox
    Friend WithEvents cmdConnect As System.Windows.Forms.Button
    Friend WithEvents lblLists As System.Windows.Forms.Label
    Friend WithEvents lvLists As System.Windows.Forms.ListView
    Friend WithEvents colList As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblWarning As System.Windows.Forms.Label
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
End Class
