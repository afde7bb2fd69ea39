''' <summary>
''' Serializable plain data holder for a trial check's status, email, remaining days, date and error
''' text.
''' </summary>
<Serializable()>
Public Class CheckTrialMessage
    Public ok As Boolean
    Public email As String
    Public daysLeft As Integer
    Public trial_year As Integer
    Public trial_month As Integer
    Public trial_day As Integer
    Public errMsg As String
End Class
