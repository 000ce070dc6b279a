''' <summary>
''' The admin's user-interface settings, created once the team settings are read. It holds no
''' setting yet.
''' </summary>
Public Class cUISettings
End Class
