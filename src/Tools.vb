Imports System.Data.OleDb
Imports System.Configuration
Public Class Tools

    ''' <summary>
    ''' Each "Debit" entry reads "debit-prefixes" and is split at its last '-'. For example,
    ''' "5-091,092" gives "5" and "091,092". Reading stops at the first empty entry, such as the one
    ''' after a trailing ';', or at the end of the setting. An entry without a '-' after its first
    ''' character leaves its slot unset.
    ''' </summary>
    Public Shared Function HelpDebits(ByRef arrDebit As String(), ByRef arrPrefix As String() ) As Boolean

        Dim intIndex As Integer
        dim lstrDebit as string =System.configuration.ConfigurationManager.AppSettings("Debit")
        Dim strs As Array = split(lstrDebit, ";" )
        intIndex = 0
        Do While intIndex < strs.Length AndAlso strs(intIndex) <> ""
            Dim intDash as integer = strs(intIndex).LastIndexOf("-")
            If intDash > 0 then
                 arrDebit(intIndex)= strs(intIndex).Substring(0,intDash)
                 arrPrefix(intIndex)= strs(intIndex).Substring(intDash + 1)
            End If
            intIndex += 1
        Loop
    End Function

    ''' <summary>
    ''' A number matches an entry when the number starts with any of that entry's comma-separated
    ''' prefixes. For example, "0921234" matches "5-091,092" and returns 5. An empty prefix, such as
    ''' one from a trailing comma, matches every number.
    ''' </summary>
    Public Shared Function GetDebit(ByVal numb As String) As Integer

        Dim strPrefixes As String
        Dim intIndex As Integer

        dim lstrDebit as string =System.configuration.ConfigurationManager.AppSettings("Debit")
        ' This value is returned only when no entry holds a '-' after its first character.
        Dim intDebit As Integer = 3 ' Constant for other more debit
        Dim strs As Array = split(lstrDebit, ";" )
        'Process for exist debit
        For intIndex = 0 To strs.length-1
            Dim intDash as integer = strs(intIndex).LastIndexOf("-")
            If intDash > 0 then
                ' CInt throws when the part before the '-' is not numeric.
                intDebit = Cint (strs(intIndex).Substring(0,intDash))
                strPrefixes = strs(intIndex).Substring(intDash + 1)
                Dim arrPrefixes As Array = split(strPrefixes, "," )
                Dim ii as integer
                For ii= 0 To arrPrefixes.Length-1
                    If numb.StartsWith(arrPrefixes(ii)) Then
                        Return intDebit
                    End If
                Next
            End If
        Next
        Return intDebit
    End Function
   
    ''' <summary>
    ''' True means rejected. A value is rejected when the user name is empty, the password is blank,
    ''' or either one holds a character other than 0-9, A-Z, a-z or '_'.
    ''' </summary>
    Public Shared Function CheckCredetials(ByVal strUser As String, ByVal strPass As String) As Boolean
        Dim i As Integer
        Dim b As Integer

        CheckCredetials = False

        ' check username
        If Len(strUser) = 0 Then CheckCredetials = True
        For i = 0 To strUser.Length - 1
            b = Asc(strUser.Substring(i, 1 ))
            If ((b >= 48 And b <= 57) Or (b >= 65 And b <= 90) Or (b >= 97 And b <= 122) Or (b = 95)) = False Then CheckCredetials = True
        Next

        'check password
        If Len(Trim(strPass)) = 0 Then CheckCredetials = True
        For i = 0 To strPass.Length - 1
            b = Asc(strPass.Substring(i,1))
            If ((b >= 48 And b <= 57) Or (b >= 65 And b <= 90) Or (b >= 97 And b <= 122) Or (b = 95)) = False Then CheckCredetials = True
        Next
    End Function

End Class
