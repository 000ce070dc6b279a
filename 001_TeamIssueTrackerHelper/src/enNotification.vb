''' <summary>
''' The automated notifications, in the order of PRO_MESSAGETEMPLATE_DISPLAY.
''' </summary>
Public Enum enNotification
    NotifyCallerOnNewTicket
    NotifyTechnicianOnTicketAssignment
    NotifyTechnicianOnReplyReceived
    NotifyUsersOnNewTicket
End Enum
