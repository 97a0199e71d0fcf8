''' <summary>
''' The program's settings, read from Setting.xml by XMLRead.readSettingXML.
''' </summary>
Public Class PropetySetting
    ''' <summary>Number of years, this year included, offered in the result list's year combo.</summary>
    Public Property YearCmb As Integer
    ''' <summary>Whether the 通知文書 tab is shown.</summary>
    Public Property TsuchiBunshoTab As Boolean
End Class
