' Adds a Technician text column to the current view of Outlook mail folders, and stores a
' technician name on individual mail items in a user property of the same name.
' AddTechnicianFieldToOutlookFolderView drives the folder side. It checks the view XML for the
' property path, and only if the path is missing does it register the field on the folder through
' AddTechnicianFieldToMailOutlookFolder, splice TechnicianColumnXML into the view with
' AppendNewStringToContent, and save and apply the view. TagMailWithAssignedTechnician fills the
' same property on each item, creating it when absent. Most Outlook calls run under On Error
' Resume Next, so failures are skipped rather than reported.
Option Strict Off
Option Explicit On
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports VB = Microsoft.VisualBasic
Public Module mOutlookView

    Public Const TECHNICIAN_FIELD As String = "Technician"
    ''' <summary>
    ''' The view XML refers to user properties by this full property path. This string both detects
    ''' an existing column and appears as the prop element of TechnicianColumnXML, so the two must
    ''' stay identical.
    ''' </summary>
    Public Const CONST_TECHNICIAN_FIELD_NAME_IN_VIEW As String = "http://schemas.microsoft.com/mapi/string/{00020329-0000-0000-C000-000000000046}/Technician"
    ''' <summary>
    ''' One column element in Outlook view XML form. It is inserted after the first existing column,
    ''' so the Technician column becomes the second column in the view.
    ''' </summary>
    Public Const TechnicianColumnXML As String = "<column>" & vbCrLf _
                                                 & "<type>string</type>" & vbCrLf _
                                                 & "<heading>Technician</heading>" & vbCrLf _
                                                 & "<prop>http://schemas.microsoft.com/mapi/string/{00020329-0000-0000-C000-000000000046}/Technician</prop>" & vbCrLf _
                                                 & "<width>59</width>" & vbCrLf _
                                                 & "<style>padding-left:3px;;text-align:left</style>" & vbCrLf _
                                                 & "<editable>0</editable>" & vbCrLf _
                                                 & "<userheading>Technician</userheading>" & vbCrLf _
                                                 & "</column>"
    Public Sub AddTechnicianFieldToOutlookFolderView(ByVal oufMailFolder As Outlook.MAPIFolder)

        On Error GoTo AddTechnicianFieldToOutlookFolderView_Error

        Dim strViewContent As String
        Dim strNewViewContent As String

        Dim ouvCurrentView As Outlook.View

        With oufMailFolder
            ' Only folders whose default item type is mail are changed; other folders are left
            ' untouched.
            If .DefaultItemType = Outlook.OlItemType.olMailItem Then

                ' Reading CurrentView can fail for some folders. The error is cleared and
                ' ouvCurrentView stays Nothing, which the test below catches.
                On Error Resume Next
                ouvCurrentView = .CurrentView

                Err.Clear()

                On Error GoTo AddTechnicianFieldToOutlookFolderView_Error

                If Not ouvCurrentView Is Nothing Then

                    strViewContent = ouvCurrentView.XML

                    If strViewContent <> "" Then

                        ' The check is case-insensitive and makes the call idempotent: once the
                        ' column exists, later calls leave the view alone.
                        If InStr(UCase(strViewContent), UCase(CONST_TECHNICIAN_FIELD_NAME_IN_VIEW)) = 0 Then

                            'AddTechnicianFieldToMailOutlookFolder.
                            AddTechnicianFieldToMailOutlookFolder(oufMailFolder)

                            'Add Technician column to the folder view
                            strNewViewContent = AppendNewStringToContent(strViewContent, TechnicianColumnXML, "</column>")

                            If strNewViewContent <> "" Then

                                ' If the view has no "</column>" to anchor on,
                                ' AppendNewStringToContent returns the XML unchanged, so the same
                                ' content is written back.
                                ouvCurrentView.XML = strNewViewContent
                                ' Save and Apply failures are cleared and ignored, so the sub ends
                                ' normally even when the view could not be stored.
                                On Error Resume Next
                                ouvCurrentView.Save()
                                ouvCurrentView.Apply()
                                Err.Clear()

                            End If
                        End If
                    End If
                End If

                ouvCurrentView = Nothing
            End If
        End With

        Exit Sub

AddTechnicianFieldToOutlookFolderView_Error:

        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mOutlookView.AddTechnicianFieldToOutlookFolderView")
    End Sub

    ''' <summary>
    ''' Registers Technician as a folder field by adding it to a throwaway post item with the third
    ''' argument True, which also adds the property to the folder's fields. The item is then saved
    ''' and deleted.
    ''' </summary>
    Private Sub AddTechnicianFieldToMailOutlookFolder(ByVal oufFolder As Outlook.MAPIFolder)

        On Error GoTo AddTechnicianFieldToMailOutlookFolder_Error

        Dim ouiNewPost As Object
        Dim oupNewProperty As Outlook.UserProperty

        On Error Resume Next
        ouiNewPost = oufFolder.Items.Add("IPM.POST")

        Err.Clear()

        On Error GoTo AddTechnicianFieldToMailOutlookFolder_Error

        If Not ouiNewPost Is Nothing Then

            On Error Resume Next
            ' Resume Next stays in force from here on, so a failure in Add, Save or Delete is
            ' skipped and never reaches the handler.
            oupNewProperty = ouiNewPost.UserProperties.Add(TECHNICIAN_FIELD, Outlook.OlUserPropertyType.olText, True)

            On Error Resume Next
            ouiNewPost.Save()
            ouiNewPost.Delete()
            Err.Clear()

        End If

        ouiNewPost = Nothing

        oupNewProperty = Nothing

        Exit Sub

AddTechnicianFieldToMailOutlookFolder_Error:

        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "Main.AddTechnicianFieldToMailOutlookFolder")
    End Sub

    ''' <summary>
    ''' Inserts strNewString, on its own line, right after the first occurrence of strWordToFind.
    ''' With content
    ''' "&lt;view&gt;&lt;column&gt;A&lt;/column&gt;&lt;column&gt;B&lt;/column&gt;&lt;/view&gt;" and
    ''' "&lt;/column&gt;", InStr finds position 16. The start part is then the first 16+9-1 = 24
    ''' characters, "&lt;view&gt;&lt;column&gt;A&lt;/column&gt;", and the end part is the remaining
    ''' 25, "&lt;column&gt;B&lt;/column&gt;&lt;/view&gt;". If the word is missing, or is the very
    ''' last text so the end part is empty, the content is returned unchanged.
    ''' </summary>
    Public Function AppendNewStringToContent(ByVal strContent As String, ByVal strNewString As String, ByVal strWordToFind As String) As String

        Dim intPosition As Long
        Dim strStartContent As String
        Dim strEndContent As String

        AppendNewStringToContent = ""

        strStartContent = ""
        strEndContent = ""

        On Error Resume Next

        ' Set before any work so that every early exit or swallowed error still returns the
        ' original content.
        AppendNewStringToContent = strContent

        intPosition = InStr(strContent, strWordToFind)

        If intPosition > 0 Then

            'Start content - start from the beggining
            strStartContent = Left(strContent, intPosition + Len(strWordToFind) - 1)

            'End content - start after the find word
            strEndContent = Right(strContent, Len(strContent) - (intPosition + Len(strWordToFind) - 1))

        End If

        If strStartContent <> "" And strEndContent <> "" Then

            'Append the string
            AppendNewStringToContent = strStartContent & vbCrLf & strNewString & vbCrLf & strEndContent

        End If

        Err.Clear()

    End Function

    ''' <summary>
    ''' Writes strUser into the item's Technician text property, creating the property if the item
    ''' lacks it and overwriting any earlier value. ouiEmail is late-bound, so any item exposing
    ''' UserProperties and Save can be passed. The item is saved only when blnSave is True;
    ''' otherwise the caller must save it for the value to persist.
    ''' </summary>
    Public Sub TagMailWithAssignedTechnician(ByVal ouiEmail As Object, ByVal strUser As String, Optional ByVal blnSave As Boolean = False)

        On Error GoTo TagMailWithAssignedTechnician_error

        Dim oupUpdateTechnician As Outlook.UserProperty

        ' A missing property either yields Nothing or raises an error that is cleared here; either
        ' way, the test below creates the property. Resume Next remains active for the rest of the
        ' sub, so later failures are skipped silently rather than reaching the handler.
        On Error Resume Next
        oupUpdateTechnician = ouiEmail.UserProperties.Item(TECHNICIAN_FIELD)

        Err.Clear()

        If oupUpdateTechnician Is Nothing Then

            'Create new property
            oupUpdateTechnician = ouiEmail.UserProperties.Add(TECHNICIAN_FIELD, Outlook.OlUserPropertyType.olText, True)

        End If

        Err.Clear()

        If Not oupUpdateTechnician Is Nothing Then

            'Update property
            oupUpdateTechnician.Value = strUser

            If blnSave Then

                'Save item
                On Error Resume Next
                ouiEmail.Save()

                Err.Clear()
            End If

        End If

        oupUpdateTechnician = Nothing

        Exit Sub

TagMailWithAssignedTechnician_error:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "OutlookView.TagMailWithAssignedTechnician")

    End Sub


End Module
