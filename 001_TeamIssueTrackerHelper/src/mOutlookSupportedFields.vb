' Holds the list of Outlook item property names the program recognises, plus small lookups that
' classify fields by name. LoadSupportFields must run before dicSupportFields is read; it turns
' the comma-separated constant into a set of lower-cased, trimmed names, so callers must
' lower-case a name before testing it. IsDateFieldOutlookInternal says whether a field holds a
' date, and GetChoiceList says which values a list field may take; both match the field name
' case-insensitively. GetDataType turns an Outlook user-property type code into a display label,
' and GetChoiceList also draws choices from the team settings and custom lists held in
' objTeamSettings.
Option Strict Off
Option Explicit On
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports VB = Microsoft.VisualBasic
Public Module mOutlookSupportedFields

    ''' <summary>
    ''' Names are separated by commas with uneven spacing, with a space before some commas and none
    ''' after others. LoadSupportFields trims each piece, so the spacing does not matter, and a name
    ''' listed twice yields one entry.
    ''' </summary>
    Private Const Outlook_Supported_fields As String = "ActualWork , AllDayEvent, AlternateRecipientAllowed, Anniversary, AssistantName, AssistantTelephoneNumber, AutoForwarded, BCC, BillingInformation, Birthday, Business2TelephoneNumber, BusinessAddress, BusinessAddressCity, BusinessAddressCountry, BusinessAddressPostalCode, BusinessAddressPostOfficeBox, BusinessAddressState, BusinessAddressStreet, BusinessFaxNumber, BusinessHomePage, BusinessTelephoneNumber, BusyStatus,CallbackTelephoneNumber, CardData, CarTelephoneNumber, Categories, cc, CheckSum, Children, Color, Companies, CompanyMainTelephoneNumber, CompanyName, Complete, ComputerNetworkName, ConferenceServerAllowExternal, ConferenceServerPassword, ContactAccount, ContactNames, ConversationIndex, ConversationTopic, CreationTime, CustomerID, DateCompleted, DeferredDeliveryTime, DelegationState, Delegator, DeleteAfterSubmit, Department, DLName, DueDate, Duration, Email1Address, Email1AddressType, Email1DisplayName, Email1EntryID, Email2Address, Email2AddressType, Email2DisplayName, Email2EntryID, Email3Address, Email3AddressType, Email3DisplayName, Email3EntryID, End, EntryID, ExpiryTime, FileAs, FirstName, FlagDueBy, FlagIcon, FlagRequest, FlagStatus, FTPSite, FullName, Gender, GovernmentIDNumber, HasPicture, Height, HidePaperClip, Hobby, Home2TelephoneNumber, HomeAddress, HomeAddressCity, HomeAddressCountry, HomeAddressPostalCode, HomeAddressPostOfficeBox, HomeAddressState, HomeAddressStreet, HomeFaxNumber, HomeTelephoneNumber, IMAddress, Importance, Initials, InternetFreeBusyAddress, ISDNNumber, IsOnlineMeeting, IsRecurring, IsRecurring, JobTitle, Journal, Language, LastModificationTime, LastName, Left, Location, MailingAddress, MailingAddressCity, MailingAddressCountry, MailingAddressPostalCode, MailingAddressPostOfficeBox, MailingAddressState, MailingAddressStreet, ManagerName, MeetingStatus, MeetingWorkspaceURL, MessageClass, MiddleName, Mileage, MobileTelephoneNumber, NetMeetingAutoStart, NetMeetingDocPathName, NetMeetingOrganizerAlias, NetMeetingServer, NetMeetingType, NetShowURL, NickName, NoAging, OfficeLocation, OptionalAttendees, Ordinal, OrganizationalIDNumber, Organizer, OriginatorDeliveryReportRequested, OtherAddress, OtherAddressCity, OtherAddressCountry, OtherAddressPostalCode, OtherAddressPostOfficeBox , OtherAddressState, OtherAddressStreet, OtherFaxNumber, OtherTelephoneNumber, Owner, Ownership, PagerNumber, PersonalHomePage, PrimaryTelephoneNumber, Profession, RadioTelephoneNumber, ReadReceiptRequested, ReceivedByEntryID, ReceivedByName, ReceivedOnBehalfOfEntryID, ReceivedOnBehalfOfName, ReceivedTime, RecipientReassignmentProhibited, ReferredBy, ReminderMinutesBeforeStart, ReminderOverrideDefault, ReminderPlaySound, ReminderSet, ReminderSoundFile, ReminderTime, ReplyRecipientNames, ReplyTime, RequiredAttendees, Resources, ResponseRequested, ResponseStatus, Role, SaveSentMessageFolder, SchedulePlusPriority, SelectedMailingAddress, SenderEmailAddress, SenderEmailType, SenderEntryID, SenderName, Sensitivity, Sent, SentOn, SentOnBehalfOfEmailAddress, SentOnBehalfOfEmailType, SentOnBehalfOfEntryID, SentOnBehalfOfName, Size, Spouse, Start, StartDate, Status, StatusOnCompletionRecipients, StatusUpdateRecipients, Subject, Submitted, Suffix, TeamTask, TelexNumber, Title, To, Top, TotalWork, TTYTDDTelephoneNumber, UnRead, User1, User2, User3, User4, VotingResponse, WebPage, Width, YomiCompanyName, YomiFirstName, YomiLastName"
    Private Const Outlook_Supported_fields_ORIGINAL As String = "ActualWork , AllDayEvent, AlternateRecipientAllowed, Anniversary, AssistantName, AssistantTelephoneNumber, AutoForwarded, BCC, BillingInformation, Birthday, Business2TelephoneNumber, BusinessAddress, BusinessAddressCity, BusinessAddressCountry, BusinessAddressPostalCode, BusinessAddressPostOfficeBox, BusinessAddressState, BusinessAddressStreet, BusinessFaxNumber, BusinessHomePage, BusinessTelephoneNumber, BusyStatus,CallbackTelephoneNumber, CardData, CarTelephoneNumber, Categories, cc, CheckSum, Children, Color, Companies, CompanyMainTelephoneNumber, CompanyName, Complete, ComputerNetworkName, ConferenceServerAllowExternal, ConferenceServerPassword, ContactAccount, ContactNames, ConversationIndex, ConversationTopic, CreationTime, CustomerID, DateCompleted, DeferredDeliveryTime, DelegationState, Delegator, DeleteAfterSubmit, Department, DLName, DueDate, Duration, Email1Address, Email1AddressType, Email1DisplayName, Email1EntryID, Email2Address, Email2AddressType, Email2DisplayName, Email2EtryID, Email3Address, Email3AddressType, Email3DisplayName, Email3EntryID, End, EndInEndTimeZone, EndUTC, EntryID, ExpiryTime, FileAs, FirstName, FlagDueBy, FlagIcon, FlagRequest, FlagStatus, FTPSite, FullName, Gender, GlobalAppointmentID, GovernmentIDNumber, HasPicture, Height, HidePaperClip, Hobby, Home2TelephoneNumber, HomeAddress, HomeAddressCity, HomeAddressCountry, HomeAddressPostalCode, HomeAddressPostOfficeBox, HomeAddressState, HomeAddressStreet, HomeFaxNumber, HomeTelephoneNumber, IMAddress, Importance, Initials, InternetCodepage, InternetFreeBusyAddress, ISDNNumber, IsOnlineMeeting, IsRecurring, IsRecurring, JobTitle, Journal, Language, LastModificationTime, LastName, Left, Location, MailingAddress, MailingAddressCity, MailingAddressCountry, MailingAddressPostalCode, MailingAddressPostOfficeBox, MailingAddressState, MailingAddressStreet, ManagerName, MeetingStatus, MeetingWorkspaceURL, MessageClass, MiddleName, Mileage, MobileTelephoneNumber, NetMeetingAutoStart, NetMeetingDocPathName, NetMeetingOrganizerAlias, NetMeetingServer, NetMeetingType, NetShowURL, NickName, NoAging, OfficeLocation, OptionalAttendees, Ordinal, OrganizationalIDNumber, Organizer, OriginatorDeliveryReportRequested, OtherAddress, OtherAddressCity, OtherAddressCountry, OtherAddressPostalCode, OtherAddressPostOfficeBox , OtherAddressState, OtherAddressStreet, OtherFaxNumber, OtherTelephoneNumber, OutlookInternalVersion, OutlookVersion, Owner, Ownership, PagerNumber, PersonalHomePage, PrimaryTelephoneNumber, Profession, RadioTelephoneNumber, ReadReceiptRequested, ReceivedByEntryID, ReceivedByName, ReceivedOnBehalfOfEntryID, ReceivedOnBehalfOfName, ReceivedTime, RecipientReassignmentProhibited, ReferredBy, ReminderMinutesBeforeStart, ReminderOverrideDefault, ReminderPlaySound, ReminderSet, ReminderSoundFile, ReminderTime, ReplyRecipientNames, ReplyTime, RequiredAttendees, Resources, ResponseRequested, ResponseStatus, Role, SaveSentMessageFolder, SchedulePlusPriority, SelectedMailingAddress, SenderEmailAddress, SenderEmailype, SenderEntryID, SenderName, Sensitivity, Sent, SentOn, SentOnBehalfOfEmailAddress, SentOnBehalfOfEmailType, SentOnBehalfOfEntryID, SentOnBehalfOfName, Size, Spouse, Start, StartDate, StartInStartTimeZone, StartUTC, Status, StatusOnCompletionRecipients, StatusUpdateRecipients, Subject, Submitted, Suffix, TeamTask, TelexNumber, Title, To, Top, TotalWork, TTYTDDTelephoneNumber, UnRead, User1, User2, User3, User4, VotingResponse, WebPage, Width, YomiCompanyName, YomiFirstName, YomiLastName"
    ''' <summary>
    ''' Filled by LoadSupportFields. Key and value are the same lower-cased name, so the dictionary
    ''' works as a set. Lookups use the dictionary's default comparer, which is case-sensitive,
    ''' which is why names are lower-cased on load.
    ''' </summary>
    Public dicSupportFields As New Dictionary(Of String, String)
    ''' <summary>
    ''' Can be called more than once: names already present are skipped, so a repeat call adds
    ''' nothing and raises no duplicate-key error.
    ''' </summary>
    Public Sub LoadSupportFields()

        ' Any failure goes to the shared error handler, and the dictionary keeps whatever names
        ' were added before the failure.
        On Error GoTo LoadSupportFields_Error

        Dim itm

        ' The start of the constant, "ActualWork , AllDayEvent", lower-cases and splits into
        ' "actualwork " and " alldayevent", which trim to "actualwork" and "alldayevent".
        For Each itm In Split(LCase(Outlook_Supported_fields), ",")

            ' Trim is applied both to the key test and to the add, so the checked key and the
            ' stored key match. Without the ContainsKey guard, Add would raise on a repeated name
            ' and end the load early.
            If Not dicSupportFields.ContainsKey(Trim(itm)) Then

                dicSupportFields.Add(Trim(itm), Trim(itm))

            End If
        Next

        Exit Sub

LoadSupportFields_Error:

        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "modSupportFields.LoadSupportFields")
    End Sub

    ''' <summary>
    ''' Returns True only for the named built-in date properties. Any other name, including an empty
    ''' string, falls through every Case, and the function returns its default, False. Matching is
    ''' case-insensitive because the input is lower-cased first, so "StartUTC" and "startutc" both
    ''' give True.
    ''' </summary>
    Function IsDateFieldOutlookInternal(ByVal strField As String) As Boolean

        ' On an error the handler is called and the function returns False.
        On Error GoTo IsDateFieldOutlookInternal_Error

        Select Case LCase(strField)

            Case "deferreddeliverytime", "expirytime"
                IsDateFieldOutlookInternal = True


            Case "end", "start", "endinendtimezone", "endutc", "replytime", "startinstarttimezone", "startutc"
                IsDateFieldOutlookInternal = True

            Case "datecompleted", "startdate", "duedate", "remindertime"

                IsDateFieldOutlookInternal = True

            Case "birthday"
                IsDateFieldOutlookInternal = True

        End Select

        Exit Function

IsDateFieldOutlookInternal_Error:

        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "modSupportFields.IsDateFieldOutlookInternal")
    End Function

    ''' <summary>
    ''' Maps an Outlook user-property type code to a display label; passing
    ''' Outlook.OlUserPropertyType.olYesNo gives "Yes/No". Select Case takes the first matching
    ''' Case, so if NOTE_TYPE, CHOICE_TYPE or USER_TYPE shares a value with an earlier Outlook type,
    ''' the earlier label wins. A code that matches no Case leaves the String result unassigned, so
    ''' the function returns Nothing.
    ''' </summary>
    Function GetDataType(ByVal intCode As Long) As String

        Select Case intCode

            Case Outlook.OlUserPropertyType.olCurrency
                GetDataType = "Currency"

            Case Outlook.OlUserPropertyType.olDateTime
                GetDataType = "Date/Time"

            Case Outlook.OlUserPropertyType.olDuration
                GetDataType = "Duration"

            Case Outlook.OlUserPropertyType.olFormula
                GetDataType = "Formula"

            Case Outlook.OlUserPropertyType.olKeywords
                GetDataType = "Keywords"

            Case Outlook.OlUserPropertyType.olNumber
                GetDataType = "Numeric"

            Case Outlook.OlUserPropertyType.olOutlookInternal
                GetDataType = "Outlook Internal"

            Case Outlook.OlUserPropertyType.olPercent
                GetDataType = "Percent"

            Case Outlook.OlUserPropertyType.olText
                GetDataType = "Text"

            Case Outlook.OlUserPropertyType.olYesNo
                GetDataType = "Yes/No"

            Case Outlook.OlUserPropertyType.olCombination
                GetDataType = "Combination"

            Case NOTE_TYPE
                GetDataType = "Note"

            Case CHOICE_TYPE
                GetDataType = "Choice"

            Case USER_TYPE
                GetDataType = "User"

            Case Outlook.OlUserPropertyType.olInteger
                GetDataType = "Integer"


        End Select

    End Function

    ''' <summary>
    ''' Returns the allowed values for a list-type field as an Object, or Nothing when the field is
    ''' unknown. The name is lower-cased before matching, so case does not matter. Built-in Outlook
    ''' fields get fixed arrays built by splitting a pipe-separated string, the three problem fields
    ''' read their values from objTeamSettings, and any other name is looked up among the custom
    ''' lists. There is no error handler, so any exception raised here reaches the caller.
    ''' </summary>
    Function GetChoiceList(ByVal strOutlookField As String)

        Dim arrChoices As Object
        Dim blnAdded As Boolean
        Dim objSingleList As cSingleList

        Select Case LCase(strOutlookField)
            Case "importance"
                ' Split on "|" yields a zero-based String array. For example, "Normal|High|Low"
                ' gives three elements with "Normal" at index 0, so the order in the text is the
                ' order in the returned array.
                arrChoices = Split("Normal|High|Low", "|")

            Case "flagstatus"
                arrChoices = Split("Complete|Marked|None", "|")

            Case "flagicon"
                arrChoices = Split("Purple|Orange|Green|Yellow|Blue|Red|None", "|")

            Case "sensitivity"
                arrChoices = Split("Personal|Private|Confidential|Normal", "|")

            Case "bodyformat"
                arrChoices = Split("Plain|HTML|Rich Text|Unspecified", "|")

            Case "busystatus"
                arrChoices = Split("Tentative|Busy|Out of Office|Free", "|")

            Case "downloadstate"
                arrChoices = Split("Full Item|Header Only", "|")

            Case "status"
                arrChoices = Split("In Progress|Completed|Waiting|Deferred|Not Started", "|")

            Case "meetingstatus"
                arrChoices = Split("Meeting|Received|Canceled|Non-Meeting", "|")

            Case "netmeetingtype"
                arrChoices = Split("Net Show|Exchange Conferencing|Net Meeting", "|")

            Case "gender"
                arrChoices = Split("Female|Male|Unspecified", "|")

            Case "selectedmailingaddress"
                arrChoices = Split("Home|Business|Other|None", "|")

            Case "delegationstate"
                arrChoices = Split("Delegation Unknown|Delegation Accepted|Delegation Declined|Not Delegated", "|")

            Case "ownership"
                arrChoices = Split("Delegated Task|Own Task|New Task", "|")

            Case "responsestatus"
                arrChoices = Split("Organized|Tentative|Accepted|Declined|Not Responded|None", "|")

            Case "recurrencestate"
                arrChoices = Split("Appointment Occurrence|Appointment Master|Appointment Exception|Appointment Not Recurring|None", "|")

            Case "problemcategory"
                ' Problem categories and statuses come from ToArray, while problem types come from
                ' ToSingleArray. All three are read from objTeamSettings at call time, so they
                ' reflect its current contents.
                arrChoices = objTeamSettings.dicProblemCategories.ToArray

            Case "problemtype"
                arrChoices = objTeamSettings.dicProblemTypes.ToSingleArray

            Case "problemstatus"
                arrChoices = objTeamSettings.dicProblemStatuses.ToArray

            Case Else

                ' Custom list fields are named with a "CL_" prefix followed by the list name. The
                ' comparison lower-cases both sides, so a field "cl_priority" matches a list named
                ' "Priority".
                blnAdded = False

                For Each objSingleList In objTeamSettings.objCustomLists.DicList.Values

                    If LCase(strOutlookField) = LCase("CL_" & objSingleList.ListName) Then

                        arrChoices = objSingleList.ToArray
                        blnAdded = True
                        ' The first matching list wins and the loop stops.
                        Exit For

                    End If

                Next

                ' When no custom list matches, a message box shows the field name and blocks until
                ' dismissed. arrChoices is never assigned in that case, so the function returns
                ' Nothing.
                If blnAdded = False Then
                    MsgBox("strOutlookField:" & strOutlookField)
                End If
        End Select

        ' The Object is returned as-is: for built-in fields it is the String array from Split, and
        ' for the other fields it is whatever the settings objects return.
        GetChoiceList = arrChoices


    End Function

End Module
