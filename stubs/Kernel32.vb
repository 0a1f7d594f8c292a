' Stand-in for kernel32's GetPrivateProfileString and WritePrivateProfileString, which Windows
' alone has: form1 reads and writes its ini files through these two functions.
Public Module Kernel32

    ''' <summary>
    ''' Puts the value of KeyName in section AppName (both matched without regard to case), or
    ''' keydefault where the file, section or key is missing, into ReturnString followed by Chr(0),
    ''' cut to NumBytes - 1 characters. Returns the length of that text.
    ''' </summary>
    Public Function GetPrivateProfileString(ByVal AppName As String, ByVal KeyName As String, ByVal keydefault As String, ByRef ReturnString As String, ByVal NumBytes As Integer, ByVal FileName As String) As Integer
        Dim value As String = keydefault
        If File.Exists(FileName) Then
            Dim section As String = Nothing
            For Each line As String In File.ReadAllLines(FileName)
                Dim text As String = line.Trim()
                Dim equal As Integer = text.IndexOf("="c)
                If text.StartsWith("[") AndAlso text.EndsWith("]") Then
                    section = text.Substring(1, text.Length - 2).Trim()
                ElseIf equal > 0 AndAlso SameName(section, AppName) AndAlso SameName(text.Substring(0, equal).Trim(), KeyName) Then
                    value = text.Substring(equal + 1).Trim()
                    Exit For
                End If
            Next
        End If
        If value.Length > NumBytes - 1 Then value = value.Substring(0, NumBytes - 1)
        ReturnString = value & Chr(0)
        Return value.Length
    End Function

    ''' <summary>
    ''' Sets KeyName=lpString in section AppName: replaces the key's line, else adds it at the end
    ''' of the section, else appends the section. Creates the file when it is missing.
    ''' </summary>
    Public Function WritePrivateProfileString(ByVal AppName As String, ByVal KeyName As String, ByVal lpString As String, ByVal FileName As String) As Integer
        Dim lines As New List(Of String)
        If File.Exists(FileName) Then lines.AddRange(File.ReadAllLines(FileName))
        Dim entry As String = KeyName & "=" & lpString
        Dim inSection As Boolean = False
        Dim sectionEnd As Integer = -1
        For i As Integer = 0 To lines.Count - 1
            Dim text As String = lines(i).Trim()
            Dim equal As Integer = text.IndexOf("="c)
            If text.StartsWith("[") AndAlso text.EndsWith("]") Then
                inSection = SameName(text.Substring(1, text.Length - 2).Trim(), AppName)
                If inSection Then sectionEnd = i + 1
            ElseIf inSection AndAlso equal > 0 AndAlso SameName(text.Substring(0, equal).Trim(), KeyName) Then
                lines(i) = entry
                File.WriteAllLines(FileName, lines)
                Return 1
            ElseIf inSection AndAlso text <> "" Then
                sectionEnd = i + 1
            End If
        Next
        If sectionEnd >= 0 Then
            lines.Insert(sectionEnd, entry)
        Else
            lines.Add("[" & AppName & "]")
            lines.Add(entry)
        End If
        File.WriteAllLines(FileName, lines)
        Return 1
    End Function

    Private Function SameName(ByVal name As String, ByVal wanted As String) As Boolean
        Return String.Equals(name, wanted, StringComparison.OrdinalIgnoreCase)
    End Function

End Module
