Imports System.IO

''' <summary>
''' Cleans and checks the names that CreateUser.AddUser builds (SamAccountName, CN, UPN).
''' </summary>
Module Check_Name

    ''' <summary>
    ''' Removes from Name every character that the NameFormat setting named by Setting lists
    ''' (RemoveChrsSAMAccountname, RemoveChrsCNName or RemoveChrsUPN), written as a plain run of
    ''' characters. A missing or empty setting leaves the name as it is. sw is AddUser's log, open
    ''' whenever Logging is not None.
    ''' </summary>
    Public Function RemoveChrs(ByVal Name As String, ByVal Setting As String, ByVal sw As StreamWriter) As String
        Dim strChrs As String = XML.Read_XML_Value(strXMLFile, "Settings/NameFormat", Setting, "")
        Dim strResult As String = Name
        If String.IsNullOrEmpty(strChrs) Or String.IsNullOrEmpty(Name) Then Return Name
        For Each c As Char In strChrs
            strResult = strResult.Replace(c.ToString, "")
        Next
        If strResult <> Name And Logging = Logging_Mode.debugging Then
            sw.WriteLine(Today & " " & TimeOfDay & " " & Setting & ": " & Name & " changed to " & strResult)
        End If
        Return strResult
    End Function

    ''' <summary>
    ''' Gives back Name as it is, or "INVAILD_CHAR" (the text AddUser tests for) when the name holds
    ''' a character of CheckArray. IsSamAccountName names the kind of name in the log line.
    ''' </summary>
    Public Function Check_Names(ByVal Name As String, ByVal IsSamAccountName As Boolean, ByVal sw As StreamWriter) As String
        If Not String.IsNullOrEmpty(Name) AndAlso Name.IndexOfAny(CheckArray.ToCharArray) <> -1 Then
            If Logging <> Logging_Mode.None Then
                sw.WriteLine(Today & " " & TimeOfDay & " Invalid character in " & If(IsSamAccountName, "SamAccountName", "CN name") & ": " & Name)
            End If
            Return "INVAILD_CHAR"
        End If
        Return Name
    End Function

End Module
