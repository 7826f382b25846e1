''' <summary>
''' Log severities with implicit values 0 to 3, Debug lowest.
''' </summary>
Public Enum LogLevel
    Debug
    Information
    Warning
    Exception
End Enum
