''' <summary>
''' Constants the admin screens share.
''' </summary>
Public Module mConstants

    ''' <summary>
    ''' Title of the admin's message boxes.
    ''' </summary>
    Public Const gcTITADMIN As String = "Team Issue Tracker Admin Process"

    ''' <summary>
    ''' The list type that cTeamSettings.SaveGlobalSettings saves as the custom lists (strTPS5).
    ''' </summary>
    Public Const CustomLists As Integer = 3

    ''' <summary>
    ''' The code subSendMessage sends to the informer once settings are saved.
    ''' </summary>
    Public Const SaveSettings As Integer = 0

End Module
