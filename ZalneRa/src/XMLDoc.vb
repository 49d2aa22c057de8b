Public Class XMLDoc

    ''' <summary>
    ''' Tag includes its opening bracket, e.g. "&lt;a&gt;", and is closed by "&lt;/a&gt;"; matching
    ''' ignores case. "x&lt;a&gt;hi&lt;/a&gt;y" returns "hi" and leaves Source as "xy". With no
    ''' match (an opening tag without its closing tag is none) or empty input, Nothing is returned
    ''' and Source is unchanged.
    ''' </summary>
    Function TagExtract(ByVal Tag As String, ByRef Source As String) As String
        Dim TagEnd As Integer
        Dim TextLen As Integer
        Dim CloseTag As String
        Dim t As Integer
        Dim l As Integer

        If Source <> "" And Tag <> "" Then
            CloseTag = "</" & Mid(Tag, 2)
            t = InStr(1, Source, Tag, CompareMethod.Text)
            If t <> 0 Then TagEnd = InStr(t + Len(Tag), Source, CloseTag, CompareMethod.Text)
            If TagEnd <> 0 Then
                t = t + Len(Tag)
                TextLen = TagEnd - t
                l = TagEnd + Len(CloseTag)
                TagExtract = Mid(Source, t, TextLen)
                Source = Mid(Source, 1, t - 1 - Len(Tag)) & Mid(Source, l)
            End If
        End If

    End Function


    Function StandardizeTF(ByVal Source As String) As String

        Dim found As Boolean

        ' Substring test ignoring case, so "10" or "Online" also give "True".
        If InStr(1, Source, "True", CompareMethod.Text) <> 0 Or InStr(1, Source, "On", CompareMethod.Text) <> 0 Or InStr(1, Source, "1", CompareMethod.Text) <> 0 Or InStr(1, Source, "Yes", CompareMethod.Text) <> 0 Or InStr(1, Source, "Checked", CompareMethod.Text) <> 0 Then
            found = True
        Else
            found = False
        End If
        If found = True Then
            StandardizeTF = "True"
        Else
            StandardizeTF = "False"
        End If

    End Function

    Function TagFind(ByVal Tag As String, ByVal Source As String) As Boolean
        Dim Position As Integer
        If Source <> "" And Tag <> "" Then
            Position = InStr(1, Source, Tag, CompareMethod.Text)
            If Position <> 0 Then
                TagFind = True
            Else
                TagFind = False
            End If
        Else
            TagFind = False
        End If

    End Function

    ''' <summary>
    ''' Tabs are stripped from the caller's variable too.
    ''' </summary>
    Function PrepareBuffer(ByRef Buffer As String) As String
        Buffer = Replace(Buffer, vbTab, "")
        PrepareBuffer = Buffer
    End Function

End Class
