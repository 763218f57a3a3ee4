''' <summary>
''' Holds shared helpers: the global str名前 (caption for message boxes and base name of the ini
''' file), a message box wrapper, a path check, and text file reading and writing in Shift_JIS by
''' default. Reading runs the path check first.
''' </summary>
Module Module1
    Private Const strSJIS As String = "Shift_JIS"
    Public str名前 As String
    Public Sub メッセージ(ByVal strMSG As String , _
                          ByVal frmOWN As Form , _
                          Optional ByVal lngBTN As MessageBoxButtons = MessageBoxButtons.OK , _
                          Optional ByVal lngICO As MessageBoxIcon = MessageBoxIcon.Exclamation)
        ' With no owner form, the box is shown without a parent.
        If (frmOWN Is Nothing) Then
            MessageBox.Show(strMSG , str名前 , lngBTN , lngICO)
        Else
            MessageBox.Show(frmOWN , strMSG ,  str名前 , lngBTN , lngICO)
        End If
    End Sub

    ''' <summary>
    ''' Returns False for an empty path and for any exception thrown by Dir. intATR is passed on to
    ''' Dir as its attribute filter.
    ''' </summary>
    Public Function パス確認(ByVal strPATH As String , _
                             Optional ByVal intATR As Integer = 0) As Boolean
        Dim flgRES As Boolean
        Try
            If (strPATH = "") Then
                flgRES = False
            Else
                flgRES = (Dir(strPATH , intATR) <> "")
            End If
        Catch ex As System.Exception
            flgRES = False
        End Try
        パス確認 = flgRES
    End Function

    ''' <summary>
    ''' On failure strBUF is left as the caller passed it, so Load's empty string stays empty.
    ''' </summary>
    Public Function テキスト読込(ByVal strNAM As String , ByRef strBUF As String , Optional ByVal strENC As String = strSJIS) As Boolean
        'ファイルの存在を確認
        If (パス確認(strNAM) = False) Then
            テキスト読込 = False
            Exit Function
        End If

        Dim TRD As System.IO.StreamReader

        Try
            TRD = New System.IO.StreamReader(strNAM , System.Text.Encoding.GetEncoding(strENC))
            strBUF = TRD.ReadToEnd
            TRD.Close()
            テキスト読込 = True
        Catch ex As System.Exception
            テキスト読込 = False
        End Try
    End Function

    Public Function テキスト書込(ByVal strNAM As String , _
                                 ByVal strBUF As String , _
                                 Optional ByVal strENC As String = strSJIS) As Boolean
        Try
            ' False means an existing file is replaced, not appended to. Using closes the file when
            ' the write fails too.
            Using SWR As New System.IO.StreamWriter(strNAM , False , System.Text.Encoding.GetEncoding(strENC))
                SWR.Write(strBUF)
            End Using
            テキスト書込 = True
        Catch ex As System.Exception
            テキスト書込 = False
        End Try
    End Function


End Module
