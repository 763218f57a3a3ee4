''' <summary>
''' Saves and restores form control values as text lines of name, tab and value. 設定書込 walks every
''' nested control through GetCTRLS, keeps those whose names begin with Chec, List or Text, and
''' appends their lines to strBUF before passing the text to テキスト書込. 設定読込 reads such text back,
''' finds each named control anywhere in the form and sets it by the same four-letter prefix.
''' </summary>
Public Class FormSettings

    ''' <summary>
    ''' Depth-first: each control comes before its own children, so the result covers the whole tree
    ''' under objTOP, not only its direct children.
    ''' </summary>
    Private Function GetCTRLS(ByVal objTOP As Control) As Control()
        Dim arrRET As New ArrayList
        For Each objCTRL As Control In objTOP.Controls
            arrRET.Add(objCTRL)
            arrRET.AddRange(GetCTRLS(objCTRL))
        Next
        Return CType(arrRET.ToArray(GetType(Control)), Control())
    End Function

    Public Sub 設定読込(ByRef objFRM As Form, ByVal strBUF As String)



        Dim intp As Integer = 0
        Dim start As Integer = 0
        Dim fin As Integer = -1
        Dim objctrls() As Control
        Dim line As String = ""
        Dim pair() As String = {"", ""}

        'ファイル終了在り
        Do While True

            ' fin holds the position of the previous line's CRLF, so start skips its two
            ' characters; fin starts at -1 so that the first start is 1.
            start = fin + 2
            fin = InStr(start, strBUF, vbCrLf)
            ' A last line not ended by CRLF is never read, since InStr then returns 0.
            If fin = 0 Then
                Exit Do
            End If
            '値取得
            line = Mid(strBUF, start, fin - start)

            ' A bad value, such as a non-number for a list or a control of another type, only
            ' shows a warning, and the loop goes on with the next line.
            Try
                intp = InStr(line, vbTab)
                ' A line without a tab ends the whole read, so the lines after it are skipped.
                If intp = 0 Then Exit Sub
                '値確認
                pair(0) = Mid(line, 1, intp - 1)
                pair(1) = Mid(line, intp + 1)
                objctrls = objFRM.Controls.Find(pair(0), True)
                If objctrls.Length > 0 Then
                    Select Case Mid(pair(0), 1, 4)
                        Case "Chec" : CType(objctrls(0), CheckBox).Checked = CType(pair(1), Boolean)
                        Case "List" : CType(objctrls(0), ListBox).SelectedIndex = CInt(pair(1))
                        Case "Text" : CType(objctrls(0), TextBox).Text = Replace(pair(1), vbLf, vbCrLf)
                    End Select
                End If

            Catch ex As Exception
                メッセージ(ex.Message, Nothing, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

        Loop


    End Sub

    Public Sub 設定書込(ByVal objFRM As Form, ByVal strFILE As String, ByVal strBUF As String)

        Dim objCTRLS() As Control

        Dim name As String = ""
        Dim output As String = ""
        Dim dat As String = ""
        Dim flg As Boolean = False

        objCTRLS = GetCTRLS(objFRM)
        ' Lines follow strBUF, each as name, tab, value, CRLF, for example "CheckBox1", tab,
        ' "True". Each line break in a text (CRLF, CR or LF) is written as LF so that the value stays
        ' on its line, and the reader turns it back into CRLF.
        output = strBUF
        For Each objCTRL As Control In objCTRLS
            flg = True
            name = objCTRL.Name
            Select Case Mid(name, 1, 4)
                Case "Chec" : dat = CStr(CType(objCTRL, CheckBox).Checked)
                Case "List" : dat = CStr(CType(objCTRL, ListBox).SelectedIndex)
                Case "Text" : dat = Replace(Replace(objCTRL.Text, vbCrLf, vbLf), vbCr, vbLf)
                Case Else : flg = False
            End Select
            If flg = True Then
                output = output & name & vbTab & dat & vbCrLf
            End If
        Next

        If (テキスト書込(strFILE, output) = False) Then
            メッセージ("設定を保存できませんでした" & vbCrLf & strFILE, Nothing, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If

    End Sub

End Class
