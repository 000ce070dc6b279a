<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSettings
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
        Me.chkUploadAttachments = New System.Windows.Forms.CheckBox
        Me.chkRemoveAttachmentsFromOutlookItem = New System.Windows.Forms.CheckBox
        Me.ckhUploadEmails = New System.Windows.Forms.CheckBox
        Me.chkRetainEmbeddedImages = New System.Windows.Forms.CheckBox
        Me.chkAllowMarkResolved = New System.Windows.Forms.CheckBox
        Me.chkAutoSyncSettingsAtStartup = New System.Windows.Forms.CheckBox
        Me.chkEmbedCaseURL = New System.Windows.Forms.CheckBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.chkAllowUntag = New System.Windows.Forms.CheckBox
        Me.chkAllowPreFillOnTicketFromMail = New System.Windows.Forms.CheckBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.optTechnicianText = New System.Windows.Forms.RadioButton
        Me.optTechnicianPerson = New System.Windows.Forms.RadioButton
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.optCallerText = New System.Windows.Forms.RadioButton
        Me.optCallerPerson = New System.Windows.Forms.RadioButton
        Me.chkAllowOwnProblemCategoryTypeValue = New System.Windows.Forms.CheckBox
        Me.chkAllowOwnProblemStatusValue = New System.Windows.Forms.CheckBox
        Me.chkTrackIncomingMails = New System.Windows.Forms.CheckBox
        Me.chkTrackOutgoingMails = New System.Windows.Forms.CheckBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.chkRemoveTickerURLFromOutgoingMail = New System.Windows.Forms.CheckBox
        Me.chkAddTechnicianFieldToOutlookView = New System.Windows.Forms.CheckBox
        Me.tabMain = New System.Windows.Forms.TabControl
        Me.tabPage1 = New System.Windows.Forms.TabPage
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.optCustomDropDownDoNothing = New System.Windows.Forms.RadioButton
        Me.optCustomDropDownPromptMeForConfirmation = New System.Windows.Forms.RadioButton
        Me.optCustomDropDownAutoUpdateChoiceFields = New System.Windows.Forms.RadioButton
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.optProblemDropDownDoNothing = New System.Windows.Forms.RadioButton
        Me.optProblemDropDownPromptMeForConfirmation = New System.Windows.Forms.RadioButton
        Me.optProblemDropDownAutoUpdateChoiceFields = New System.Windows.Forms.RadioButton
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.optEditMode = New System.Windows.Forms.RadioButton
        Me.optReadMode = New System.Windows.Forms.RadioButton
        Me.Label9 = New System.Windows.Forms.Label
        Me.cboColorThreadFont = New AMTWebEditNET.ColorCombobox
        Me.Label8 = New System.Windows.Forms.Label
        Me.cboColorThreadBG = New AMTWebEditNET.ColorCombobox
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.chkUseCommonAccountOnMailReply = New System.Windows.Forms.CheckBox
        Me.lblBehalfPermission = New System.Windows.Forms.Label
        Me.cmdChooseCommonAccount = New System.Windows.Forms.Button
        Me.txtCommonAccount = New System.Windows.Forms.TextBox
        Me.chkAccountOutgoingMails = New System.Windows.Forms.CheckBox
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.chkDisableNotificationToCallerIfNoTechnicianAssigned = New System.Windows.Forms.CheckBox
        Me.cmdChooseUsersToNotifyOnNewTicket = New System.Windows.Forms.Button
        Me.txtNotifyTheseUsersOnNewTicket = New System.Windows.Forms.TextBox
        Me.chkNotifyUsersOnNewTicket = New System.Windows.Forms.CheckBox
        Me.chkNotifyTechnicianReplyReceived = New System.Windows.Forms.CheckBox
        Me.chkNotifyTechnicianWhenAssigned = New System.Windows.Forms.CheckBox
        Me.chkNotifyCallerNewTicket = New System.Windows.Forms.CheckBox
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.tabMain.SuspendLayout()
        Me.tabPage1.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkUploadAttachments
        '
        Me.chkUploadAttachments.AutoSize = True
        Me.chkUploadAttachments.Location = New System.Drawing.Point(22, 17)
        Me.chkUploadAttachments.Name = "chkUploadAttachments"
        Me.chkUploadAttachments.Size = New System.Drawing.Size(242, 17)
        Me.chkUploadAttachments.TabIndex = 1
        Me.chkUploadAttachments.Text = "Retain attachments in SharePoint Ticket Item"
        Me.chkUploadAttachments.UseVisualStyleBackColor = True
        '
        'chkRemoveAttachmentsFromOutlookItem
        '
        Me.chkRemoveAttachmentsFromOutlookItem.AutoSize = True
        Me.chkRemoveAttachmentsFromOutlookItem.Location = New System.Drawing.Point(46, 34)
        Me.chkRemoveAttachmentsFromOutlookItem.Name = "chkRemoveAttachmentsFromOutlookItem"
        Me.chkRemoveAttachmentsFromOutlookItem.Size = New System.Drawing.Size(289, 17)
        Me.chkRemoveAttachmentsFromOutlookItem.TabIndex = 2
        Me.chkRemoveAttachmentsFromOutlookItem.Text = "Remove attachments from processed Outlook mail item"
        Me.chkRemoveAttachmentsFromOutlookItem.UseVisualStyleBackColor = True
        '
        'ckhUploadEmails
        '
        Me.ckhUploadEmails.AutoSize = True
        Me.ckhUploadEmails.Location = New System.Drawing.Point(22, 57)
        Me.ckhUploadEmails.Name = "ckhUploadEmails"
        Me.ckhUploadEmails.Size = New System.Drawing.Size(417, 17)
        Me.ckhUploadEmails.TabIndex = 3
        Me.ckhUploadEmails.Text = "Upload Outlook mail item as MSG file attachment within the SharePoint Ticket Item"
        Me.ckhUploadEmails.UseVisualStyleBackColor = True
        '
        'chkRetainEmbeddedImages
        '
        Me.chkRetainEmbeddedImages.AutoSize = True
        Me.chkRetainEmbeddedImages.Location = New System.Drawing.Point(22, 76)
        Me.chkRetainEmbeddedImages.Name = "chkRetainEmbeddedImages"
        Me.chkRetainEmbeddedImages.Size = New System.Drawing.Size(266, 17)
        Me.chkRetainEmbeddedImages.TabIndex = 4
        Me.chkRetainEmbeddedImages.Text = "Retain embedded images in SharePoint Ticket item"
        Me.chkRetainEmbeddedImages.UseVisualStyleBackColor = True
        '
        'chkAllowMarkResolved
        '
        Me.chkAllowMarkResolved.AutoSize = True
        Me.chkAllowMarkResolved.Location = New System.Drawing.Point(24, 43)
        Me.chkAllowMarkResolved.Name = "chkAllowMarkResolved"
        Me.chkAllowMarkResolved.Size = New System.Drawing.Size(361, 17)
        Me.chkAllowMarkResolved.TabIndex = 10
        Me.chkAllowMarkResolved.Text = "Allow Technician to Mark a SharePoint Ticket as resolved from Outlook"
        Me.chkAllowMarkResolved.UseVisualStyleBackColor = True
        '
        'chkAutoSyncSettingsAtStartup
        '
        Me.chkAutoSyncSettingsAtStartup.AutoSize = True
        Me.chkAutoSyncSettingsAtStartup.Location = New System.Drawing.Point(19, 19)
        Me.chkAutoSyncSettingsAtStartup.Name = "chkAutoSyncSettingsAtStartup"
        Me.chkAutoSyncSettingsAtStartup.Size = New System.Drawing.Size(446, 17)
        Me.chkAutoSyncSettingsAtStartup.TabIndex = 5
        Me.chkAutoSyncSettingsAtStartup.Text = "Sync Issue Tracking configurations from Team Settings Data Source at Outlook Start" & _
            " Up"
        Me.chkAutoSyncSettingsAtStartup.UseVisualStyleBackColor = True
        '
        'chkEmbedCaseURL
        '
        Me.chkEmbedCaseURL.AutoSize = True
        Me.chkEmbedCaseURL.Location = New System.Drawing.Point(19, 37)
        Me.chkEmbedCaseURL.Name = "chkEmbedCaseURL"
        Me.chkEmbedCaseURL.Size = New System.Drawing.Size(417, 17)
        Me.chkEmbedCaseURL.TabIndex = 6
        Me.chkEmbedCaseURL.Text = "Embed shortcut to the SharePoint Ticket URL into the processed Outlook mail item"
        Me.chkEmbedCaseURL.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(488, 438)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(89, 29)
        Me.cmdCancel.TabIndex = 11
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(393, 438)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(89, 29)
        Me.cmdOK.TabIndex = 10
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'chkAllowUntag
        '
        Me.chkAllowUntag.AutoSize = True
        Me.chkAllowUntag.Location = New System.Drawing.Point(24, 6)
        Me.chkAllowUntag.Name = "chkAllowUntag"
        Me.chkAllowUntag.Size = New System.Drawing.Size(341, 17)
        Me.chkAllowUntag.TabIndex = 7
        Me.chkAllowUntag.Text = "Allow Technician to Untag and reset published mail item in Outlook"
        Me.chkAllowUntag.UseVisualStyleBackColor = True
        '
        'chkAllowPreFillOnTicketFromMail
        '
        Me.chkAllowPreFillOnTicketFromMail.AutoSize = True
        Me.chkAllowPreFillOnTicketFromMail.Location = New System.Drawing.Point(24, 24)
        Me.chkAllowPreFillOnTicketFromMail.Name = "chkAllowPreFillOnTicketFromMail"
        Me.chkAllowPreFillOnTicketFromMail.Size = New System.Drawing.Size(396, 17)
        Me.chkAllowPreFillOnTicketFromMail.TabIndex = 8
        Me.chkAllowPreFillOnTicketFromMail.Text = "Allow Technician to Pre-fill information on new Ticket generated from an email"
        Me.chkAllowPreFillOnTicketFromMail.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.optTechnicianText)
        Me.Panel1.Controls.Add(Me.optTechnicianPerson)
        Me.Panel1.Location = New System.Drawing.Point(18, 12)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(461, 22)
        Me.Panel1.TabIndex = 16
        '
        'optTechnicianText
        '
        Me.optTechnicianText.AutoSize = True
        Me.optTechnicianText.Location = New System.Drawing.Point(185, 3)
        Me.optTechnicianText.Name = "optTechnicianText"
        Me.optTechnicianText.Size = New System.Drawing.Size(80, 17)
        Me.optTechnicianText.TabIndex = 15
        Me.optTechnicianText.TabStop = True
        Me.optTechnicianText.Text = "Simple Text"
        Me.optTechnicianText.UseVisualStyleBackColor = True
        '
        'optTechnicianPerson
        '
        Me.optTechnicianPerson.AutoSize = True
        Me.optTechnicianPerson.Location = New System.Drawing.Point(4, 3)
        Me.optTechnicianPerson.Name = "optTechnicianPerson"
        Me.optTechnicianPerson.Size = New System.Drawing.Size(103, 17)
        Me.optTechnicianPerson.TabIndex = 14
        Me.optTechnicianPerson.TabStop = True
        Me.optTechnicianPerson.Text = "Person or Group"
        Me.optTechnicianPerson.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.optCallerText)
        Me.Panel2.Controls.Add(Me.optCallerPerson)
        Me.Panel2.Location = New System.Drawing.Point(19, 12)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(461, 22)
        Me.Panel2.TabIndex = 18
        '
        'optCallerText
        '
        Me.optCallerText.AutoSize = True
        Me.optCallerText.Location = New System.Drawing.Point(185, 2)
        Me.optCallerText.Name = "optCallerText"
        Me.optCallerText.Size = New System.Drawing.Size(80, 17)
        Me.optCallerText.TabIndex = 17
        Me.optCallerText.TabStop = True
        Me.optCallerText.Text = "Simple Text"
        Me.optCallerText.UseVisualStyleBackColor = True
        '
        'optCallerPerson
        '
        Me.optCallerPerson.AutoSize = True
        Me.optCallerPerson.Location = New System.Drawing.Point(4, 3)
        Me.optCallerPerson.Name = "optCallerPerson"
        Me.optCallerPerson.Size = New System.Drawing.Size(103, 17)
        Me.optCallerPerson.TabIndex = 16
        Me.optCallerPerson.TabStop = True
        Me.optCallerPerson.Text = "Person or Group"
        Me.optCallerPerson.UseVisualStyleBackColor = True
        '
        'chkAllowOwnProblemCategoryTypeValue
        '
        Me.chkAllowOwnProblemCategoryTypeValue.AutoSize = True
        Me.chkAllowOwnProblemCategoryTypeValue.Location = New System.Drawing.Point(24, 62)
        Me.chkAllowOwnProblemCategoryTypeValue.Name = "chkAllowOwnProblemCategoryTypeValue"
        Me.chkAllowOwnProblemCategoryTypeValue.Size = New System.Drawing.Size(346, 17)
        Me.chkAllowOwnProblemCategoryTypeValue.TabIndex = 11
        Me.chkAllowOwnProblemCategoryTypeValue.Text = "Allow Technician to Fill their own Problem Category and Type value"
        Me.chkAllowOwnProblemCategoryTypeValue.UseVisualStyleBackColor = True
        '
        'chkAllowOwnProblemStatusValue
        '
        Me.chkAllowOwnProblemStatusValue.AutoSize = True
        Me.chkAllowOwnProblemStatusValue.Location = New System.Drawing.Point(24, 80)
        Me.chkAllowOwnProblemStatusValue.Name = "chkAllowOwnProblemStatusValue"
        Me.chkAllowOwnProblemStatusValue.Size = New System.Drawing.Size(284, 17)
        Me.chkAllowOwnProblemStatusValue.TabIndex = 13
        Me.chkAllowOwnProblemStatusValue.Text = "Allow Technician to Fill their own Problem Status value"
        Me.chkAllowOwnProblemStatusValue.UseVisualStyleBackColor = True
        '
        'chkTrackIncomingMails
        '
        Me.chkTrackIncomingMails.AutoSize = True
        Me.chkTrackIncomingMails.Location = New System.Drawing.Point(19, 105)
        Me.chkTrackIncomingMails.Name = "chkTrackIncomingMails"
        Me.chkTrackIncomingMails.Size = New System.Drawing.Size(356, 17)
        Me.chkTrackIncomingMails.TabIndex = 24
        Me.chkTrackIncomingMails.Text = "Automatically track incoming replies and update the SharePoint ticket"
        Me.chkTrackIncomingMails.UseVisualStyleBackColor = True
        '
        'chkTrackOutgoingMails
        '
        Me.chkTrackOutgoingMails.AutoSize = True
        Me.chkTrackOutgoingMails.Location = New System.Drawing.Point(19, 143)
        Me.chkTrackOutgoingMails.Name = "chkTrackOutgoingMails"
        Me.chkTrackOutgoingMails.Size = New System.Drawing.Size(439, 17)
        Me.chkTrackOutgoingMails.TabIndex = 25
        Me.chkTrackOutgoingMails.Text = "Automatically track outgoing replies and notifications and update the SharePoint " & _
            "ticket"
        Me.chkTrackOutgoingMails.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(36, 122)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(318, 13)
        Me.Label5.TabIndex = 26
        Me.Label5.Text = "Note: Applicable only to the Inbox folder of your primary mailbox"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(39, 160)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(339, 13)
        Me.Label6.TabIndex = 27
        Me.Label6.Text = "Note: Applicable only to the SentItems folder of your primary mailbox"
        '
        'chkRemoveTickerURLFromOutgoingMail
        '
        Me.chkRemoveTickerURLFromOutgoingMail.AutoSize = True
        Me.chkRemoveTickerURLFromOutgoingMail.Location = New System.Drawing.Point(19, 57)
        Me.chkRemoveTickerURLFromOutgoingMail.Name = "chkRemoveTickerURLFromOutgoingMail"
        Me.chkRemoveTickerURLFromOutgoingMail.Size = New System.Drawing.Size(279, 17)
        Me.chkRemoveTickerURLFromOutgoingMail.TabIndex = 28
        Me.chkRemoveTickerURLFromOutgoingMail.Text = "Remove embedded ticket URL in outgoing email reply"
        Me.chkRemoveTickerURLFromOutgoingMail.UseVisualStyleBackColor = True
        '
        'chkAddTechnicianFieldToOutlookView
        '
        Me.chkAddTechnicianFieldToOutlookView.AutoSize = True
        Me.chkAddTechnicianFieldToOutlookView.Location = New System.Drawing.Point(19, 76)
        Me.chkAddTechnicianFieldToOutlookView.Name = "chkAddTechnicianFieldToOutlookView"
        Me.chkAddTechnicianFieldToOutlookView.Size = New System.Drawing.Size(316, 17)
        Me.chkAddTechnicianFieldToOutlookView.TabIndex = 29
        Me.chkAddTechnicianFieldToOutlookView.Text = "Add Technician field in the Outlook view for tracking purpose"
        Me.chkAddTechnicianFieldToOutlookView.UseVisualStyleBackColor = True
        '
        'tabMain
        '
        Me.tabMain.Controls.Add(Me.tabPage1)
        Me.tabMain.Controls.Add(Me.TabPage2)
        Me.tabMain.Controls.Add(Me.TabPage3)
        Me.tabMain.Controls.Add(Me.TabPage4)
        Me.tabMain.Location = New System.Drawing.Point(12, 12)
        Me.tabMain.Name = "tabMain"
        Me.tabMain.SelectedIndex = 0
        Me.tabMain.Size = New System.Drawing.Size(566, 412)
        Me.tabMain.TabIndex = 30
        '
        'tabPage1
        '
        Me.tabPage1.Controls.Add(Me.GroupBox5)
        Me.tabPage1.Controls.Add(Me.GroupBox4)
        Me.tabPage1.Controls.Add(Me.GroupBox3)
        Me.tabPage1.Controls.Add(Me.GroupBox2)
        Me.tabPage1.Controls.Add(Me.GroupBox1)
        Me.tabPage1.Controls.Add(Me.Label9)
        Me.tabPage1.Controls.Add(Me.cboColorThreadFont)
        Me.tabPage1.Controls.Add(Me.Label8)
        Me.tabPage1.Controls.Add(Me.cboColorThreadBG)
        Me.tabPage1.Controls.Add(Me.chkAllowUntag)
        Me.tabPage1.Controls.Add(Me.chkAllowMarkResolved)
        Me.tabPage1.Controls.Add(Me.chkAllowPreFillOnTicketFromMail)
        Me.tabPage1.Controls.Add(Me.chkAllowOwnProblemCategoryTypeValue)
        Me.tabPage1.Controls.Add(Me.chkAllowOwnProblemStatusValue)
        Me.tabPage1.Location = New System.Drawing.Point(4, 22)
        Me.tabPage1.Name = "tabPage1"
        Me.tabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPage1.Size = New System.Drawing.Size(558, 386)
        Me.tabPage1.TabIndex = 0
        Me.tabPage1.Text = "Tickets"
        Me.tabPage1.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Panel2)
        Me.GroupBox5.Location = New System.Drawing.Point(24, 284)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(523, 40)
        Me.GroupBox5.TabIndex = 38
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Data type to be used for Caller Name in SharePoint Ticket:"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Panel1)
        Me.GroupBox4.Location = New System.Drawing.Point(25, 238)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(523, 40)
        Me.GroupBox4.TabIndex = 37
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Data type to be used for Technician Name in SharePoint Ticket:"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Panel5)
        Me.GroupBox3.Location = New System.Drawing.Point(25, 192)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(523, 40)
        Me.GroupBox3.TabIndex = 36
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Changes in drop-down list of custom fields should:"
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.optCustomDropDownDoNothing)
        Me.Panel5.Controls.Add(Me.optCustomDropDownPromptMeForConfirmation)
        Me.Panel5.Controls.Add(Me.optCustomDropDownAutoUpdateChoiceFields)
        Me.Panel5.Location = New System.Drawing.Point(18, 12)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(461, 22)
        Me.Panel5.TabIndex = 28
        '
        'optCustomDropDownDoNothing
        '
        Me.optCustomDropDownDoNothing.AutoSize = True
        Me.optCustomDropDownDoNothing.Location = New System.Drawing.Point(362, 2)
        Me.optCustomDropDownDoNothing.Name = "optCustomDropDownDoNothing"
        Me.optCustomDropDownDoNothing.Size = New System.Drawing.Size(78, 17)
        Me.optCustomDropDownDoNothing.TabIndex = 19
        Me.optCustomDropDownDoNothing.TabStop = True
        Me.optCustomDropDownDoNothing.Text = "Do Nothing"
        Me.optCustomDropDownDoNothing.UseVisualStyleBackColor = True
        '
        'optCustomDropDownPromptMeForConfirmation
        '
        Me.optCustomDropDownPromptMeForConfirmation.AutoSize = True
        Me.optCustomDropDownPromptMeForConfirmation.Location = New System.Drawing.Point(185, 2)
        Me.optCustomDropDownPromptMeForConfirmation.Name = "optCustomDropDownPromptMeForConfirmation"
        Me.optCustomDropDownPromptMeForConfirmation.Size = New System.Drawing.Size(157, 17)
        Me.optCustomDropDownPromptMeForConfirmation.TabIndex = 17
        Me.optCustomDropDownPromptMeForConfirmation.TabStop = True
        Me.optCustomDropDownPromptMeForConfirmation.Text = "Prompt Me for Confirmation"
        Me.optCustomDropDownPromptMeForConfirmation.UseVisualStyleBackColor = True
        '
        'optCustomDropDownAutoUpdateChoiceFields
        '
        Me.optCustomDropDownAutoUpdateChoiceFields.AutoSize = True
        Me.optCustomDropDownAutoUpdateChoiceFields.Location = New System.Drawing.Point(4, 3)
        Me.optCustomDropDownAutoUpdateChoiceFields.Name = "optCustomDropDownAutoUpdateChoiceFields"
        Me.optCustomDropDownAutoUpdateChoiceFields.Size = New System.Drawing.Size(163, 17)
        Me.optCustomDropDownAutoUpdateChoiceFields.TabIndex = 16
        Me.optCustomDropDownAutoUpdateChoiceFields.TabStop = True
        Me.optCustomDropDownAutoUpdateChoiceFields.Text = "Auto-Update SharePoint lists"
        Me.optCustomDropDownAutoUpdateChoiceFields.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Panel4)
        Me.GroupBox2.Location = New System.Drawing.Point(24, 146)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(523, 40)
        Me.GroupBox2.TabIndex = 35
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Changes in drop-down list of Problem Category, Type or Status should:"
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.optProblemDropDownDoNothing)
        Me.Panel4.Controls.Add(Me.optProblemDropDownPromptMeForConfirmation)
        Me.Panel4.Controls.Add(Me.optProblemDropDownAutoUpdateChoiceFields)
        Me.Panel4.Location = New System.Drawing.Point(19, 11)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(457, 29)
        Me.Panel4.TabIndex = 27
        '
        'optProblemDropDownDoNothing
        '
        Me.optProblemDropDownDoNothing.AutoSize = True
        Me.optProblemDropDownDoNothing.Location = New System.Drawing.Point(362, 3)
        Me.optProblemDropDownDoNothing.Name = "optProblemDropDownDoNothing"
        Me.optProblemDropDownDoNothing.Size = New System.Drawing.Size(78, 17)
        Me.optProblemDropDownDoNothing.TabIndex = 18
        Me.optProblemDropDownDoNothing.TabStop = True
        Me.optProblemDropDownDoNothing.Text = "Do Nothing"
        Me.optProblemDropDownDoNothing.UseVisualStyleBackColor = True
        '
        'optProblemDropDownPromptMeForConfirmation
        '
        Me.optProblemDropDownPromptMeForConfirmation.AutoSize = True
        Me.optProblemDropDownPromptMeForConfirmation.Location = New System.Drawing.Point(185, 3)
        Me.optProblemDropDownPromptMeForConfirmation.Name = "optProblemDropDownPromptMeForConfirmation"
        Me.optProblemDropDownPromptMeForConfirmation.Size = New System.Drawing.Size(157, 17)
        Me.optProblemDropDownPromptMeForConfirmation.TabIndex = 17
        Me.optProblemDropDownPromptMeForConfirmation.TabStop = True
        Me.optProblemDropDownPromptMeForConfirmation.Text = "Prompt Me for Confirmation"
        Me.optProblemDropDownPromptMeForConfirmation.UseVisualStyleBackColor = True
        '
        'optProblemDropDownAutoUpdateChoiceFields
        '
        Me.optProblemDropDownAutoUpdateChoiceFields.AutoSize = True
        Me.optProblemDropDownAutoUpdateChoiceFields.Location = New System.Drawing.Point(4, 3)
        Me.optProblemDropDownAutoUpdateChoiceFields.Name = "optProblemDropDownAutoUpdateChoiceFields"
        Me.optProblemDropDownAutoUpdateChoiceFields.Size = New System.Drawing.Size(163, 17)
        Me.optProblemDropDownAutoUpdateChoiceFields.TabIndex = 16
        Me.optProblemDropDownAutoUpdateChoiceFields.TabStop = True
        Me.optProblemDropDownAutoUpdateChoiceFields.Text = "Auto-Update SharePoint lists"
        Me.optProblemDropDownAutoUpdateChoiceFields.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Panel3)
        Me.GroupBox1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(24, 100)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(523, 40)
        Me.GroupBox1.TabIndex = 34
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Clicking the URL or Button in Email opens the SharePoint Ticket in:"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.optEditMode)
        Me.Panel3.Controls.Add(Me.optReadMode)
        Me.Panel3.Location = New System.Drawing.Point(19, 14)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(461, 22)
        Me.Panel3.TabIndex = 24
        '
        'optEditMode
        '
        Me.optEditMode.AutoSize = True
        Me.optEditMode.Location = New System.Drawing.Point(185, 2)
        Me.optEditMode.Name = "optEditMode"
        Me.optEditMode.Size = New System.Drawing.Size(72, 17)
        Me.optEditMode.TabIndex = 17
        Me.optEditMode.TabStop = True
        Me.optEditMode.Text = "Edit Mode"
        Me.optEditMode.UseVisualStyleBackColor = True
        '
        'optReadMode
        '
        Me.optReadMode.AutoSize = True
        Me.optReadMode.Location = New System.Drawing.Point(4, 3)
        Me.optReadMode.Name = "optReadMode"
        Me.optReadMode.Size = New System.Drawing.Size(79, 17)
        Me.optReadMode.TabIndex = 16
        Me.optReadMode.TabStop = True
        Me.optReadMode.Text = "Read Mode"
        Me.optReadMode.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(22, 358)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(203, 13)
        Me.Label9.TabIndex = 33
        Me.Label9.Text = "Font Color of Email Thread Heading"
        '
        'cboColorThreadFont
        '
        Me.cboColorThreadFont.ColorType = AMTWebEditNET.ColorCombobox.ColorEnum.Text
        Me.cboColorThreadFont.FocusStyle = AMTWebEditNET.ColorCombobox.FocusStyleEnum.Specialized
        Me.cboColorThreadFont.Location = New System.Drawing.Point(230, 358)
        Me.cboColorThreadFont.Name = "cboColorThreadFont"
        Me.cboColorThreadFont.SelectedColor = System.Drawing.Color.Empty
        Me.cboColorThreadFont.Size = New System.Drawing.Size(190, 28)
        Me.cboColorThreadFont.TabIndex = 32
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(22, 333)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(177, 13)
        Me.Label8.TabIndex = 31
        Me.Label8.Text = "BackColor of Email Thread Box"
        '
        'cboColorThreadBG
        '
        Me.cboColorThreadBG.ColorType = AMTWebEditNET.ColorCombobox.ColorEnum.Text
        Me.cboColorThreadBG.FocusStyle = AMTWebEditNET.ColorCombobox.FocusStyleEnum.Specialized
        Me.cboColorThreadBG.Location = New System.Drawing.Point(231, 333)
        Me.cboColorThreadBG.Name = "cboColorThreadBG"
        Me.cboColorThreadBG.SelectedColor = System.Drawing.Color.Empty
        Me.cboColorThreadBG.Size = New System.Drawing.Size(189, 28)
        Me.cboColorThreadBG.TabIndex = 30
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.chkUseCommonAccountOnMailReply)
        Me.TabPage2.Controls.Add(Me.lblBehalfPermission)
        Me.TabPage2.Controls.Add(Me.cmdChooseCommonAccount)
        Me.TabPage2.Controls.Add(Me.txtCommonAccount)
        Me.TabPage2.Controls.Add(Me.chkAccountOutgoingMails)
        Me.TabPage2.Controls.Add(Me.chkAddTechnicianFieldToOutlookView)
        Me.TabPage2.Controls.Add(Me.chkTrackIncomingMails)
        Me.TabPage2.Controls.Add(Me.chkRemoveTickerURLFromOutgoingMail)
        Me.TabPage2.Controls.Add(Me.chkEmbedCaseURL)
        Me.TabPage2.Controls.Add(Me.chkAutoSyncSettingsAtStartup)
        Me.TabPage2.Controls.Add(Me.chkTrackOutgoingMails)
        Me.TabPage2.Controls.Add(Me.Label6)
        Me.TabPage2.Controls.Add(Me.Label5)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(558, 386)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Automation"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'chkUseCommonAccountOnMailReply
        '
        Me.chkUseCommonAccountOnMailReply.AutoSize = True
        Me.chkUseCommonAccountOnMailReply.Location = New System.Drawing.Point(42, 280)
        Me.chkUseCommonAccountOnMailReply.Name = "chkUseCommonAccountOnMailReply"
        Me.chkUseCommonAccountOnMailReply.Size = New System.Drawing.Size(351, 17)
        Me.chkUseCommonAccountOnMailReply.TabIndex = 34
        Me.chkUseCommonAccountOnMailReply.Text = "Use the above common account when replying to a ticket in Outlook"
        Me.chkUseCommonAccountOnMailReply.UseVisualStyleBackColor = True
        '
        'lblBehalfPermission
        '
        Me.lblBehalfPermission.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBehalfPermission.Location = New System.Drawing.Point(39, 242)
        Me.lblBehalfPermission.Name = "lblBehalfPermission"
        Me.lblBehalfPermission.Size = New System.Drawing.Size(442, 35)
        Me.lblBehalfPermission.TabIndex = 33
        Me.lblBehalfPermission.Text = "Note: To use this feature, all technicians should have 'Send on behalf' permissio" & _
            "n granted over this account"
        '
        'cmdChooseCommonAccount
        '
        Me.cmdChooseCommonAccount.Location = New System.Drawing.Point(408, 216)
        Me.cmdChooseCommonAccount.Name = "cmdChooseCommonAccount"
        Me.cmdChooseCommonAccount.Size = New System.Drawing.Size(78, 23)
        Me.cmdChooseCommonAccount.TabIndex = 32
        Me.cmdChooseCommonAccount.Text = "Choose..."
        Me.cmdChooseCommonAccount.UseVisualStyleBackColor = True
        '
        'txtCommonAccount
        '
        Me.txtCommonAccount.Location = New System.Drawing.Point(39, 217)
        Me.txtCommonAccount.Name = "txtCommonAccount"
        Me.txtCommonAccount.Size = New System.Drawing.Size(363, 21)
        Me.txtCommonAccount.TabIndex = 31
        '
        'chkAccountOutgoingMails
        '
        Me.chkAccountOutgoingMails.AutoSize = True
        Me.chkAccountOutgoingMails.Location = New System.Drawing.Point(19, 197)
        Me.chkAccountOutgoingMails.Name = "chkAccountOutgoingMails"
        Me.chkAccountOutgoingMails.Size = New System.Drawing.Size(379, 17)
        Me.chkAccountOutgoingMails.TabIndex = 30
        Me.chkAccountOutgoingMails.Text = "Use the following mailbox account for all outgoing automated notifications"
        Me.chkAccountOutgoingMails.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.chkUploadAttachments)
        Me.TabPage3.Controls.Add(Me.chkRemoveAttachmentsFromOutlookItem)
        Me.TabPage3.Controls.Add(Me.ckhUploadEmails)
        Me.TabPage3.Controls.Add(Me.chkRetainEmbeddedImages)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(558, 386)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Attachments"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.chkDisableNotificationToCallerIfNoTechnicianAssigned)
        Me.TabPage4.Controls.Add(Me.cmdChooseUsersToNotifyOnNewTicket)
        Me.TabPage4.Controls.Add(Me.txtNotifyTheseUsersOnNewTicket)
        Me.TabPage4.Controls.Add(Me.chkNotifyUsersOnNewTicket)
        Me.TabPage4.Controls.Add(Me.chkNotifyTechnicianReplyReceived)
        Me.TabPage4.Controls.Add(Me.chkNotifyTechnicianWhenAssigned)
        Me.TabPage4.Controls.Add(Me.chkNotifyCallerNewTicket)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(558, 386)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Notifications"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'chkDisableNotificationToCallerIfNoTechnicianAssigned
        '
        Me.chkDisableNotificationToCallerIfNoTechnicianAssigned.AutoSize = True
        Me.chkDisableNotificationToCallerIfNoTechnicianAssigned.Location = New System.Drawing.Point(37, 39)
        Me.chkDisableNotificationToCallerIfNoTechnicianAssigned.Name = "chkDisableNotificationToCallerIfNoTechnicianAssigned"
        Me.chkDisableNotificationToCallerIfNoTechnicianAssigned.Size = New System.Drawing.Size(374, 17)
        Me.chkDisableNotificationToCallerIfNoTechnicianAssigned.TabIndex = 36
        Me.chkDisableNotificationToCallerIfNoTechnicianAssigned.Text = "Do not send notification to caller if no technician is assigned to the Ticket"
        Me.chkDisableNotificationToCallerIfNoTechnicianAssigned.UseVisualStyleBackColor = True
        '
        'cmdChooseUsersToNotifyOnNewTicket
        '
        Me.cmdChooseUsersToNotifyOnNewTicket.Location = New System.Drawing.Point(406, 149)
        Me.cmdChooseUsersToNotifyOnNewTicket.Name = "cmdChooseUsersToNotifyOnNewTicket"
        Me.cmdChooseUsersToNotifyOnNewTicket.Size = New System.Drawing.Size(78, 23)
        Me.cmdChooseUsersToNotifyOnNewTicket.TabIndex = 35
        Me.cmdChooseUsersToNotifyOnNewTicket.Text = "Choose..."
        Me.cmdChooseUsersToNotifyOnNewTicket.UseVisualStyleBackColor = True
        '
        'txtNotifyTheseUsersOnNewTicket
        '
        Me.txtNotifyTheseUsersOnNewTicket.Location = New System.Drawing.Point(37, 150)
        Me.txtNotifyTheseUsersOnNewTicket.Multiline = True
        Me.txtNotifyTheseUsersOnNewTicket.Name = "txtNotifyTheseUsersOnNewTicket"
        Me.txtNotifyTheseUsersOnNewTicket.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtNotifyTheseUsersOnNewTicket.Size = New System.Drawing.Size(363, 97)
        Me.txtNotifyTheseUsersOnNewTicket.TabIndex = 34
        '
        'chkNotifyUsersOnNewTicket
        '
        Me.chkNotifyUsersOnNewTicket.AutoSize = True
        Me.chkNotifyUsersOnNewTicket.Location = New System.Drawing.Point(17, 130)
        Me.chkNotifyUsersOnNewTicket.Name = "chkNotifyUsersOnNewTicket"
        Me.chkNotifyUsersOnNewTicket.Size = New System.Drawing.Size(367, 17)
        Me.chkNotifyUsersOnNewTicket.TabIndex = 33
        Me.chkNotifyUsersOnNewTicket.Text = "Notify the following users when a new ticket is generated in SharePoint"
        Me.chkNotifyUsersOnNewTicket.UseVisualStyleBackColor = True
        '
        'chkNotifyTechnicianReplyReceived
        '
        Me.chkNotifyTechnicianReplyReceived.AutoSize = True
        Me.chkNotifyTechnicianReplyReceived.Location = New System.Drawing.Point(17, 83)
        Me.chkNotifyTechnicianReplyReceived.Name = "chkNotifyTechnicianReplyReceived"
        Me.chkNotifyTechnicianReplyReceived.Size = New System.Drawing.Size(386, 17)
        Me.chkNotifyTechnicianReplyReceived.TabIndex = 12
        Me.chkNotifyTechnicianReplyReceived.Text = "Send notification to Technician when a new reply from the caller is received"
        Me.chkNotifyTechnicianReplyReceived.UseVisualStyleBackColor = True
        '
        'chkNotifyTechnicianWhenAssigned
        '
        Me.chkNotifyTechnicianWhenAssigned.AutoSize = True
        Me.chkNotifyTechnicianWhenAssigned.Location = New System.Drawing.Point(18, 62)
        Me.chkNotifyTechnicianWhenAssigned.Name = "chkNotifyTechnicianWhenAssigned"
        Me.chkNotifyTechnicianWhenAssigned.Size = New System.Drawing.Size(294, 17)
        Me.chkNotifyTechnicianWhenAssigned.TabIndex = 10
        Me.chkNotifyTechnicianWhenAssigned.Text = "Send notification to Technician when a ticket is assigned"
        Me.chkNotifyTechnicianWhenAssigned.UseVisualStyleBackColor = True
        '
        'chkNotifyCallerNewTicket
        '
        Me.chkNotifyCallerNewTicket.AutoSize = True
        Me.chkNotifyCallerNewTicket.Location = New System.Drawing.Point(15, 20)
        Me.chkNotifyCallerNewTicket.Name = "chkNotifyCallerNewTicket"
        Me.chkNotifyCallerNewTicket.Size = New System.Drawing.Size(364, 17)
        Me.chkNotifyCallerNewTicket.TabIndex = 9
        Me.chkNotifyCallerNewTicket.Text = "Send confirmation notification to Caller when a new ticket is generated"
        Me.chkNotifyCallerNewTicket.UseVisualStyleBackColor = True
        '
        'frmSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(589, 479)
        Me.Controls.Add(Me.tabMain)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSettings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Advanced Team Settings"
        Me.TopMost = True
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.tabMain.ResumeLayout(False)
        Me.tabPage1.ResumeLayout(False)
        Me.tabPage1.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents chkUploadAttachments As System.Windows.Forms.CheckBox
    Friend WithEvents chkRemoveAttachmentsFromOutlookItem As System.Windows.Forms.CheckBox
    Friend WithEvents ckhUploadEmails As System.Windows.Forms.CheckBox
    Friend WithEvents chkRetainEmbeddedImages As System.Windows.Forms.CheckBox
    Friend WithEvents chkAllowMarkResolved As System.Windows.Forms.CheckBox
    Friend WithEvents chkAutoSyncSettingsAtStartup As System.Windows.Forms.CheckBox
    Friend WithEvents chkEmbedCaseURL As System.Windows.Forms.CheckBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents chkAllowUntag As System.Windows.Forms.CheckBox
    Friend WithEvents chkAllowPreFillOnTicketFromMail As System.Windows.Forms.CheckBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents optTechnicianPerson As System.Windows.Forms.RadioButton
    Friend WithEvents optTechnicianText As System.Windows.Forms.RadioButton
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents optCallerText As System.Windows.Forms.RadioButton
    Friend WithEvents optCallerPerson As System.Windows.Forms.RadioButton
    Friend WithEvents chkAllowOwnProblemCategoryTypeValue As System.Windows.Forms.CheckBox
    Friend WithEvents chkAllowOwnProblemStatusValue As System.Windows.Forms.CheckBox
    Friend WithEvents chkTrackIncomingMails As System.Windows.Forms.CheckBox
    Friend WithEvents chkTrackOutgoingMails As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents chkRemoveTickerURLFromOutgoingMail As System.Windows.Forms.CheckBox
    Friend WithEvents chkAddTechnicianFieldToOutlookView As System.Windows.Forms.CheckBox
    Friend WithEvents tabMain As System.Windows.Forms.TabControl
    Friend WithEvents tabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents cmdChooseCommonAccount As System.Windows.Forms.Button
    Friend WithEvents txtCommonAccount As System.Windows.Forms.TextBox
    Friend WithEvents chkAccountOutgoingMails As System.Windows.Forms.CheckBox
    Friend WithEvents chkUseCommonAccountOnMailReply As System.Windows.Forms.CheckBox
    Friend WithEvents lblBehalfPermission As System.Windows.Forms.Label
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents chkDisableNotificationToCallerIfNoTechnicianAssigned As System.Windows.Forms.CheckBox
    Friend WithEvents cmdChooseUsersToNotifyOnNewTicket As System.Windows.Forms.Button
    Friend WithEvents txtNotifyTheseUsersOnNewTicket As System.Windows.Forms.TextBox
    Friend WithEvents chkNotifyUsersOnNewTicket As System.Windows.Forms.CheckBox
    Friend WithEvents chkNotifyTechnicianReplyReceived As System.Windows.Forms.CheckBox
    Friend WithEvents chkNotifyTechnicianWhenAssigned As System.Windows.Forms.CheckBox
    Friend WithEvents chkNotifyCallerNewTicket As System.Windows.Forms.CheckBox
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents optEditMode As System.Windows.Forms.RadioButton
    Friend WithEvents optReadMode As System.Windows.Forms.RadioButton
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents optProblemDropDownPromptMeForConfirmation As System.Windows.Forms.RadioButton
    Friend WithEvents optProblemDropDownAutoUpdateChoiceFields As System.Windows.Forms.RadioButton
    Friend WithEvents optProblemDropDownDoNothing As System.Windows.Forms.RadioButton
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents optCustomDropDownPromptMeForConfirmation As System.Windows.Forms.RadioButton
    Friend WithEvents optCustomDropDownAutoUpdateChoiceFields As System.Windows.Forms.RadioButton
    Friend WithEvents optCustomDropDownDoNothing As System.Windows.Forms.RadioButton
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cboColorThreadBG As AMTWebEditNET.ColorCombobox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents cboColorThreadFont As AMTWebEditNET.ColorCombobox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
End Class
