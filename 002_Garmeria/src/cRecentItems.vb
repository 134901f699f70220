''' <summary>
''' Keeps up to ten recent file names under AppName in keys File1 to File10 of the "Config" settings
''' section, newest first. AddToRecent skips names already listed, else MoveAlongRecent shifts each
''' non-empty key from File9 down to File1 one key later before the new name takes File1.
''' </summary>
Public Class cRecentItems

    Public Property AppName As String
    Public Property Section As String

    Public Sub AddToRecent(ByVal FileName As String)
        Dim s As String
        For Each s In GetRecent()
            If s = FileName Then Exit Sub


        Next

        MoveAlongRecent()
        SaveSetting(AppName, "Config", "File1", FileName)
    End Sub

    Public Function GetRecent() As Collection
        Dim f As New Collection
        Dim S As String
        For I = 1 To 10
            S = GetSetting(AppName, "Config", "File" & I.ToString, "")
            If S <> "" Then f.Add(S)
        Next
        Return f

    End Function
    Public Sub MoveAlongRecent()
        Dim S As String
        For I = 9 To 1 Step -1
            S = GetSetting(AppName, "Config", "File" & I.ToString, "")
            If S <> "" Then
                SaveSetting(AppName, "Config", "File" & (I + 1).ToString, S)
            End If

        Next
    End Sub

End Class
