' Reads update-related values from HKEY_CURRENT_USER and turns the DSTAT entry into a day count.
' Each registry method returns an empty string when its main value is missing. Otherwise it
' returns that value followed by any optional values present, comma-joined. asGetRefreshDays
' splits the DSTAT result and measures whole days from its date part to today.
Namespace pmsCommonNet4
Public Class clsOnlineUpdateInfo
    Public Function mpReturnDSTATValueFromRegistry() As String
        Dim asValueToReturn As String = ""
        ' DSTATDT is only read when DSTAT exists, so a lone DSTATDT value still yields an empty
        ' string.
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\DSTAT", "DSTAT", Nothing) IsNot Nothing Then
            asValueToReturn = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\DSTAT", "DSTAT", Nothing).ToString
            If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\DSTAT", "DSTATDT", Nothing) IsNot Nothing Then
                asValueToReturn = asValueToReturn & "," & My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\DSTAT", "DSTATDT", Nothing).ToString
            End If
        End If
        Return asValueToReturn
    End Function
    ''' <summary>
    ''' Parts are appended only when present, so if RMDAFT is absent, RMDCURDATE moves into the
    ''' second comma position; callers cannot tell the two apart by position.
    ''' </summary>
    Public Function mpReturnShowUpdateAlertValueFromRegistry() As String
        Dim asValueToReturn As String = ""
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\SHOWUPDATEALERT", "SHOWUPDATEALERT", Nothing) IsNot Nothing Then
            asValueToReturn = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\SHOWUPDATEALERT", "SHOWUPDATEALERT", Nothing).ToString
            If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\SHOWUPDATEALERT", "RMDAFT", Nothing) IsNot Nothing Then
                asValueToReturn = asValueToReturn & "," & My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\SHOWUPDATEALERT", "RMDAFT", Nothing).ToString
            End If
            If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\SHOWUPDATEALERT", "RMDCURDATE", Nothing) IsNot Nothing Then
                asValueToReturn = asValueToReturn & "," & My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\SHOWUPDATEALERT", "RMDCURDATE", Nothing).ToString
            End If
        End If
        Return asValueToReturn
    End Function

    Public Function asGetRefreshDays() As Integer
        Try
            Dim asDSTAT As String = ""
            asDSTAT = mpReturnDSTATValueFromRegistry()
            ' Split on an empty string returns one empty element, so a missing DSTAT value reaches
            ' the Else branch and gives 0, not -1.
            Dim asStrArry() As String = Split(asDSTAT, ",")
            Dim asLastRefreshDaysDiff As Integer = -1
            Dim asLastRefreshCurrDt As Date = Nothing
            Dim asRefseshDt As Date = Nothing
            If asStrArry.Length > 0 Then
                If asStrArry.Length > 1 Then
                    ' Takes the second comma-separated part; if DSTAT itself contains a comma,
                    ' that part comes from DSTAT rather than DSTATDT. Text CDate cannot parse
                    ' throws and makes the function return -1.
                    asRefseshDt = CDate(asStrArry(1))
                    asRefseshDt = asRefseshDt.Date
                Else
                    asRefseshDt = (Now.Date).Date
                End If
                asLastRefreshCurrDt = (Now).Date
                ' Counts whole calendar days from the stored date to today. For example, a date
                ' three days back gives 3, and a future date gives a negative number.
                asLastRefreshDaysDiff = DateDiff(DateInterval.Day, asRefseshDt, asLastRefreshCurrDt)
            End If
            Return asLastRefreshDaysDiff
        Catch ex As Exception
            Return -1
        End Try
    End Function
End Class
End Namespace
