' Stand-in for the suite's common library clsCommDB.dll: the initial settings file
' (INI\初期設定.xml under the program folder), the database connection, the management date, the
' message table, the error log and the save dialog and CSV writing the programs share. Only the
' members the program calls.
Imports System.IO
Imports System.Xml.Serialization
Imports System.Data.OracleClient

Namespace clsCommDB

    Public Class mclsCommDB

        ''' <summary>The initial settings, one text field per entry of the settings file.</summary>
        Public Structure XmlIni
            Dim Xml会社 As String
            Dim Xml店舗 As String
            Dim Xml名称 As String
            Dim Xml端末 As String
            Dim Xml端末名称 As String
            Dim Xml担当者 As String
            Dim Xml複数起動 As String
            Dim Xmlオラクル As String
            Dim XmlCSV_READ_PATH As String
            Dim XmlCSV_READ_PATHLast As String
            Dim XmlCSV_READ_Last As String
            Dim XmlCSV_WRITE_PATH As String
            Dim XmlCSV_WRITE_PATHLast As String
            Dim XmlCSV_WRITE_Last As String
            Dim XmlEXCEL_PATH As String
            Dim XmlPDF_PATH As String
            Dim XmlLOG_PATH As String
            Dim XmlLOG As String
            Dim Xml端末Level As String
            Dim Xml担当Level As String
            Dim XmlメンテMode As String
            Dim Xml実行チェック As String
            Dim XmlSuperPassWord As String
            Dim XmlPrintNo As String
            Dim Xml検索 As String
            Dim Xml処理店舗 As String
            Dim Xmlプリンター As String
            Dim Xml週開始曜日 As String
            Dim XmlTotalPage As String
        End Structure

        Public Const C_初期設定_File As String = "初期設定.xml"

        ''' <summary>The company of the last settings read, for the suite's screens that have no settings of their own.</summary>
        Public Shared gintKAISYA As Integer

        ''' <summary>A test's answer to the save dialog; when set it is asked instead of showing the dialog.</summary>
        Public Shared gfncDialogAnswer As Func(Of SaveFileDialog, DialogResult)

        Public Xml初期設定 As XmlIni
        Public mstrPATH As String = ""
        Public mcnnMate As New OracleConnection
        Public gintSYS_TYPE As Integer
        Public mintSYSDATE As Integer
        Public mintSYSDATE_Time As Integer
        Public mintPrintSEQ_999 As Integer
        Public mstrMsg_1 As String = ""

        Public mstrCSV_Write_Title As String = ""
        Public mstrCSV_Write_Path As String = ""
        Public mstrCSV_Write_Name As String = ""
        Public mstrCSV_Write_Filter As String = ""
        Public mstrCSV_Write_Filter_Chk As String = ""
        Public mstrCSV_Write_File_Name As String = ""
        Public mintCSV_Write_Status As Integer

        Private ReadOnly mSerializer As New XmlSerializer(GetType(XmlIni))
        Private ReadOnly mShift_JIS As Text.Encoding = Text.Encoding.GetEncoding("Shift_JIS")

        Private ReadOnly Property mstrIniFile As String
            Get
                Return Path.Combine(Path.Combine(mstrPATH, "INI"), C_初期設定_File)
            End Get
        End Property

        ''' <summary>Reads the initial settings; False when the file is missing or unreadable.</summary>
        Public Function pfc共通開始(ByVal objOwner As Object) As Boolean
            Try
                Using st As New FileStream(mstrIniFile, FileMode.Open, FileAccess.Read)
                    Xml初期設定 = CType(mSerializer.Deserialize(st), XmlIni)
                End Using
                gintKAISYA = CInt(Val(Xml初期設定.Xml会社))
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>Writes the initial settings back, with what the program changed in Xml初期設定.</summary>
        Public Sub psb共通終了()
            Using st As New StreamWriter(mstrIniFile, False, mShift_JIS)
                mSerializer.Serialize(st, Xml初期設定)
            End Using
        End Sub

        ''' <summary>Opens mcnnMate on the database the settings name (a path relative to the program folder or full).</summary>
        Public Function pfcDBOpen() As Boolean
            Try
                mcnnMate = New OracleConnection("Data Source=" & Path.Combine(mstrPATH, Xml初期設定.Xmlオラクル))
                mcnnMate.Open()
                Return True
            Catch ex As Exception
                psbログ出力ERR("clsCommDB", "DBオープンエラー:" & ex.Message)
                Return False
            End Try
        End Function

        ''' <summary>The management date of the company (yyyyMMdd) and the time of the start (HHmmss).</summary>
        Public Sub pfcGetSysdate()
            Dim cmd As New OracleCommand("SELECT YMD FROM KANRI WHERE KAISYA = :KAISYA", mcnnMate)
            cmd.Parameters.AddWithValue(":KAISYA", gintKAISYA)
            Using rdr = cmd.ExecuteReader()
                If rdr.Read() Then
                    mintSYSDATE = CInt(rdr("YMD"))
                Else
                    mintSYSDATE = CInt(Format(Today, "yyyyMMdd"))
                End If
            End Using
            mintSYSDATE_Time = CInt(Format(Now, "HHmmss"))
        End Sub

        ''' <summary>Reads message intNo of the message table into mstrMsg_1; False when it has none.</summary>
        Public Function FncGET_MSG(ByVal intNo As Integer, ByVal intNo2 As Integer) As Boolean
            mstrMsg_1 = ""
            Try
                Dim cmd As New OracleCommand("SELECT MSG FROM MSG WHERE MSGNO = :MSGNO", mcnnMate)
                cmd.Parameters.AddWithValue(":MSGNO", intNo)
                Using rdr = cmd.ExecuteReader()
                    If Not rdr.Read() Then Return False
                    mstrMsg_1 = CStr(rdr("MSG"))
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>Appends a line to the program's error log in the settings' log folder.</summary>
        Public Sub psbログ出力ERR(ByVal strPGMID As String, ByVal strText As String)
            Dim strDir As String = Xml初期設定.XmlLOG_PATH
            If String.IsNullOrEmpty(strDir) Then strDir = Path.Combine(mstrPATH, "LOG")
            Directory.CreateDirectory(strDir)
            File.AppendAllText(Path.Combine(strDir, strPGMID & "_ERR.log"),
                               Format(Now, "yyyy/MM/dd HH:mm:ss") & " " & strText & vbNewLine, mShift_JIS)
        End Sub

        ''' <summary>
        ''' Asks for the file to write. Status 0: chosen (mstrCSV_Write_File_Name, and its folder in
        ''' mstrCSV_Write_Path); 1: cancelled; 2: no file name; 9: the dialog failed.
        ''' </summary>
        Public Sub pfcCSV_Write_Main()
            mstrCSV_Write_File_Name = ""
            Try
                Using dlg As New SaveFileDialog
                    dlg.Title = mstrCSV_Write_Title
                    If Directory.Exists(mstrCSV_Write_Path) Then dlg.InitialDirectory = mstrCSV_Write_Path
                    dlg.FileName = mstrCSV_Write_Name
                    dlg.Filter = mstrCSV_Write_Filter
                    dlg.OverwritePrompt = True
                    Dim ans As DialogResult = If(gfncDialogAnswer Is Nothing, dlg.ShowDialog(), gfncDialogAnswer(dlg))
                    If ans <> DialogResult.OK Then
                        mintCSV_Write_Status = 1
                    ElseIf dlg.FileName.Trim = "" Then
                        mintCSV_Write_Status = 2
                    Else
                        mstrCSV_Write_File_Name = dlg.FileName
                        If Not mstrCSV_Write_File_Name.ToUpper.EndsWith(mstrCSV_Write_Filter_Chk.ToUpper) Then
                            mstrCSV_Write_File_Name &= mstrCSV_Write_Filter_Chk.ToLower
                        End If
                        mstrCSV_Write_Path = Path.GetDirectoryName(mstrCSV_Write_File_Name)
                        mintCSV_Write_Status = 0
                    End If
                End Using
            Catch ex As Exception
                psbログ出力ERR("clsCommDB", "ファイル選択エラー:" & ex.Message)
                mintCSV_Write_Status = 9
            End Try
        End Sub

        ''' <summary>Writes strText and a line end in Shift_JIS; blnAppend False starts the file anew.</summary>
        Public Function pfcCSV_Write_Item(ByVal strPGMID As String, ByVal blnAppend As Boolean, ByVal strText As String) As Boolean
            Try
                Using st As New StreamWriter(mstrCSV_Write_File_Name, blnAppend, mShift_JIS)
                    st.WriteLine(strText)
                End Using
                Return True
            Catch ex As Exception
                psbログ出力ERR(strPGMID, "CSV書込みエラー:" & ex.Message)
                Return False
            End Try
        End Function

    End Class

End Namespace
