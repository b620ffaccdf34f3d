' Lets a user pick a host XML, device XML or firmware hex file, shows every pairing of that file
' with the stored host, firmware and device lists in Grid1, and on publish uploads the file over
' FTP and records it in MySQL. Form1_Load sets the FTP parameters, fills the three name-to-version
' dictionaries through QueryNameLists and shows the stored pairing table. Each pick button stores
' the local path in ToolStripLabel1.Tag, the file name in ToolStripLabel2.Text and a kind of 1, 2
' or 3 in ToolStripLabel2.Tag, and ToolStripButton1 picks the upload method from that kind. Each
' upload method checks the server for the name, uploads, then writes all its INSERTs in one
' transaction, and deletes the remote file if anything throws after the upload. After every
' publish the dictionaries and the table are reloaded.
Imports System.ComponentModel
Imports System.Data
Imports System.IO
Imports System.Text
Imports System.Management
Imports DevModeFirmwareInfo.UTSModule


Public Class Form1
    ''' <summary>
    ''' Every DbExecutor created in this form opens with this connection string.
    ''' </summary>
    Public DbConnString As String = "Server=db.example;Port=3307;Database=pelretia_rcu_db;Uid=<db-user>;Pwd=<db-password>;charset=utf8;"
    ''' <summary>
    ''' Name-to-version lists filled by QueryNameLists. They are Nothing until the form loads.
    ''' </summary>
    Public GFirmwareli As Dictionary(Of String, String)
    Public GHostli As Dictionary(Of String, String)
    Public GDevli As Dictionary(Of String, String)

    ''' <summary>
    ''' Host XML pick: the file is accepted only when its first DEV_NAME element, trimmed and
    ''' lowercased, matches the expected name. The grid then pairs this one host with every stored
    ''' firmware and device, and kind 1 routes the publish to UploadHostFile.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim filepath = SelectXmlFile()
        If String.IsNullOrEmpty(filepath) Then Exit Sub
        Dim DEV_NAME = XmlFieldText(filepath, "DEV_NAME")
        If DEV_NAME.Trim.ToLower.Equals("pelretia_c12") Then
            Me.ToolStripLabel2.Text = Path.GetFileName(filepath)
            Me.ToolStripLabel2.Tag = 1
            Me.ToolStripLabel1.Tag = filepath
            Dim hostDict As Dictionary(Of String, String) = New Dictionary(Of String, String)
            ' A missing, unreadable or fractional DEV_DATA_MODEL_VER becomes 0, so the host
            ' version cell then shows "0".
            Dim devversion = XmlFieldNumber(filepath, "DEV_DATA_MODEL_VER")
            hostDict.Add(Me.ToolStripLabel2.Text, devversion.ToString)

            ' GFirmwareli and GDevli come from QueryNameLists; if either is empty, no rows are
            ' added and the grid shows only its header.
            LoadData(GFirmwareli, hostDict, GDevli)
        Else
            MessageBox.Show("请选择正确的xml文件")
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Finds the first element with this name anywhere in the document and converts its trimmed
    ''' text in two steps: Double first, then the Double's string form to Integer. "3" and "3.0"
    ''' both give 3, but "3.5" gives the string "3.5", which Integer.TryParse rejects, so the result
    ''' is 0. A missing field, non-numeric text or any load error also gives 0, so callers cannot
    ''' tell a real 0 from a failure.
    ''' </summary>
    Public Function XmlFieldNumber(xmlFile As String, fieldName As String) As Integer

        Try
            ' 创建 XML 文档对象并加载文件
            Dim xmlDoc As New Xml.XmlDocument()
            xmlDoc.Load(xmlFile)

            ' 使用 XPath 表达式查找字段
            Dim fieldNode As Xml.XmlNode = xmlDoc.SelectSingleNode($"//{fieldName}")

            ' 检查字段是否存在
            If fieldNode IsNot Nothing Then
                ' 字段存在，返回内容
                Dim content As String = fieldNode.InnerText.Trim()
                Dim result As Integer = 0
                Dim number = 0.0
                Double.TryParse(content, number)
                Integer.TryParse(number, result)
                Return result ' 返回内容
            Else
                Return 0 ' 字段不存在
            End If
        Catch ex As Exception

            Return 0 ' 发生异常时返回 0
        End Try
    End Function

    ''' <summary>
    ''' Returns the first matching element's InnerText untrimmed, or "" when the field is missing or
    ''' the file fails to load or parse. It never returns Nothing, so callers can call Trim on the
    ''' result directly.
    ''' </summary>
    Public Function XmlFieldText(xmlFile As String, fieldName As String) As String

        Try
            ' 创建 XML 文档对象并加载文件
            Dim xmlDoc As New Xml.XmlDocument()
            xmlDoc.Load(xmlFile)

            ' 使用 XPath 表达式查找字段
            Dim fieldNode As Xml.XmlNode = xmlDoc.SelectSingleNode($"//{fieldName}")

            ' 检查字段是否存在
            If fieldNode IsNot Nothing Then
                ' 字段存在，返回内容
                Dim content As String = fieldNode.InnerText
                Return content
            Else
                Return "" ' 字段不存在
            End If
        Catch ex As Exception
            Return "" ' 发生异常时返回空字符串
        End Try
    End Function

    ''' <summary>
    ''' Clears and rebuilds the grid, then adds one row for every firmware, host and device
    ''' combination, with firmware as the outer loop and device as the inner one. For example, 3
    ''' firmware, 1 host and 4 devices give 12 rows. If any of the three dictionaries is Nothing,
    ''' the For Each throws after the grid has already been reset.
    ''' </summary>
    Public Sub LoadData(Firmwareli As Dictionary(Of String, String), Hostli As Dictionary(Of String, String), Devli As Dictionary(Of String, String))
        initdevmodefirmware()
        For Each firmware In Firmwareli
            For Each host In Hostli
                For Each dev In Devli
                    Me.Grid1.AddItem("", True)
                    ' AddItem appends a row, so Rows - 1 is the new row's index. Row 0 is the
                    ' header, so the first data row shows 1.
                    Me.Grid1.Cell(Me.Grid1.Rows - 1, 0).Text = Me.Grid1.Rows - 1
                    Me.Grid1.Cell(Me.Grid1.Rows - 1, 1).Text = host.Value
                    Me.Grid1.Cell(Me.Grid1.Rows - 1, 2).Text = host.Key
                    Me.Grid1.Cell(Me.Grid1.Rows - 1, 3).Text = firmware.Value
                    Me.Grid1.Cell(Me.Grid1.Rows - 1, 4).Text = firmware.Key
                    Me.Grid1.Cell(Me.Grid1.Rows - 1, 5).Text = dev.Value
                    Me.Grid1.Cell(Me.Grid1.Rows - 1, 6).Text = dev.Key
                    ' Every pairing starts as valid. The upload loops read "1" or "true" from this
                    ' column as available.
                    Me.Grid1.Cell(Me.Grid1.Rows - 1, 7).Text = "1"
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Resets Grid1 to a header row and eight columns. The upload methods read cells by these fixed
    ''' indexes: 1 host version, 2 host, 3 firmware version, 4 firmware, 5 device version, 6 device
    ''' and 7 validity checkbox. Every column is locked first and column 7 is unlocked last, so the
    ''' user can only toggle validity.
    ''' </summary>
    Public Sub initdevmodefirmware()
        With Me.Grid1
            .NewFile()
            .ExtendLastCol = True
            .DisplayRowNumber = True
            ' Only the header remains, so data rows start at index 1, which matches the For i = 1
            ' loops in the upload methods.
            .Rows = 1
            .Cols = 8
            For i As Integer = 0 To .Cols - 1
                .Column(i).Alignment = FlexCell.AlignmentEnum.flexAlignCenterCenter
                .Column(i).Locked = True
            Next


            .Cell(0, 0).Text = "序号"
            .Column(0).Width = 30

            .Cell(0, 1).Text = "主机版本"
            .Column(1).Width = 30

            .Cell(0, 2).Text = "主机"
            .Column(2).Width = 200

            .Cell(0, 3).Text = "固件版本"
            .Column(3).Width = 30

            .Cell(0, 4).Text = "固件"
            .Column(4).Width = 200

            .Cell(0, 5).Text = "设备版本"
            .Column(5).Width = 30

            .Cell(0, 6).Text = "设备"
            .Column(6).Width = 200

            .Cell(0, 7).Text = "是否有效"
            .Column(7).CellType = FlexCell.CellTypeEnum.flexCellTypeCheckBox
            .Column(7).Locked = False
        End With
    End Sub
    ''' <summary>
    ''' Returns the chosen full path, or Nothing on cancel. Callers test with String.IsNullOrEmpty,
    ''' which covers both Nothing and "".
    ''' </summary>
    Public Function SelectXmlFile() As String
        Using openFileDialog As New OpenFileDialog()
            ' 设置对话框标题（可选）
            openFileDialog.Title = "请选择 XML 文件"

            ' 设置文件过滤器，只允许选择 XML 文件
            openFileDialog.Filter = "XML 文件 (*.xml)|*.xml"

            ' 设置是否允许多选（这里文件必须单选）
            openFileDialog.Multiselect = False

            ' 检查文件是否存在
            openFileDialog.CheckFileExists = True
            openFileDialog.CheckPathExists = True

            ' 显示对话框并等待用户操作
            If openFileDialog.ShowDialog() = DialogResult.OK Then
                ' 返回所选文件路径
                Return openFileDialog.FileName
            End If
        End Using

        ' 如果用户取消选择，返回 Nothing
        Return Nothing
    End Function
    ''' <summary>
    ''' Works like SelectXmlFile, but the filter lists .hex files; it feeds only the firmware pick.
    ''' </summary>
    Public Function SelectHexFile() As String
        Using openFileDialog As New OpenFileDialog()
            ' 设置对话框标题（可选）
            openFileDialog.Title = "请选择 XML 文件"

            ' 设置文件过滤器，只允许选择 HEX 文件
            openFileDialog.Filter = "XML 文件 (*.hex)|*.HEX"

            ' 设置是否允许多选（这里文件必须单选）
            openFileDialog.Multiselect = False

            ' 检查文件是否存在
            openFileDialog.CheckFileExists = True
            openFileDialog.CheckPathExists = True

            ' 显示对话框并等待用户操作
            If openFileDialog.ShowDialog() = DialogResult.OK Then
                ' 返回所选文件路径
                Return openFileDialog.FileName
            End If
        End Using

        ' 如果用户取消选择，返回 Nothing
        Return Nothing
    End Function
    ''' <summary>
    ''' These values go to UtsFtp.InitConnectParams in Form1_Load before any FTP call is made.
    ''' </summary>
    Public FtpHost As String = "ftp.example"
    Public FtpPort As Integer = 50
    Public FtpUser As String = "<ftp-user>"
    Public FtpPwd As String = "<ftp-password>"
    ''' <summary>
    ''' Fills the three name-to-version dictionaries from tbl_devmode_firmware_info. Each query
    ''' partitions by name and keeps the row with the lowest ID, so every name appears once and
    ''' carries the version from its earliest record. For example, rows (ID 1, hostA, v1) and (ID 5,
    ''' hostA, v2) give hostA → v1. Any exception is swallowed after Close, and the dictionaries
    ''' keep whatever was added before the failure.
    ''' </summary>
    Public Sub QueryNameLists()
        ' The dictionaries are replaced before the Try, so after this call they are never Nothing,
        ' even if the database cannot be reached.
        GFirmwareli = New Dictionary(Of String, String)
        GHostli = New Dictionary(Of String, String)
        GDevli = New Dictionary(Of String, String)

        Dim SqlQuery As String = "SELECT HostVersion, HostName
                                    FROM (
                                        SELECT HostVersion,
                                               HostName,
                                               ROW_NUMBER() OVER (PARTITION BY HostName ORDER BY ID) AS rn
                                        FROM tbl_devmode_firmware_info
                                    ) t
                                    WHERE rn = 1;"
        Dim data As DataTable

        Using ObjExec = New DbExecutor(DbExecutor.DbTypeEnum.Mysql, Me.DbConnString)

            Try
                ObjExec.Open()

                data = ObjExec.ExecuteDataTable(SqlQuery, True)
                ' HostName is unique per result row because of rn = 1, so Add does not meet a
                ' duplicate key here. A NULL name becomes "" through DBNull.ToString.
                For Each row As DataRow In data.Rows
                    GHostli.Add(row("HostName").ToString, row("HostVersion").ToString)
                Next

                SqlQuery = "SELECT FirmwareVersion, FirmwareName
                                    FROM (
                                        SELECT FirmwareVersion,
                                               FirmwareName,
                                               ROW_NUMBER() OVER (PARTITION BY FirmwareName ORDER BY ID) AS rn
                                        FROM tbl_devmode_firmware_info
                                    ) t
                                    WHERE rn = 1;"
                data = ObjExec.ExecuteDataTable(SqlQuery, True)
                For Each row As DataRow In data.Rows
                    GFirmwareli.Add(row("FirmwareName").ToString, row("FirmwareVersion").ToString)
                Next

                SqlQuery = "SELECT DevVersion, DevName
                                        FROM (
                                            SELECT DevVersion,
                                           DevName,
                                           ROW_NUMBER() OVER (PARTITION BY DevName ORDER BY ID) AS rn
                                        FROM tbl_devmode_firmware_info
                                    ) t
                                    WHERE rn = 1;;"
                data = ObjExec.ExecuteDataTable(SqlQuery, True)
                For Each row As DataRow In data.Rows
                    GDevli.Add(row("DevName").ToString, row("DevVersion").ToString)
                Next

                ObjExec.Close()
            Catch ex As Exception
                ObjExec.Close()

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Binds the whole table to Grid1, newest ID first, and locks it. The table name is inserted
    ''' straight into the SQL text, and every shown caller passes a literal. Binding replaces the
    ''' eight-column layout from initdevmodefirmware, so the grid no longer holds the pairing rows
    ''' that the upload loops read by index until the next pick. On an error the grid is left
    ''' unchanged.
    ''' </summary>
    Public Sub QueryData(tablename)

        Dim sqlstring As String = $"SELECT * FROM {tablename} ORDER BY ID DESC;"

        Dim data As DataTable

        Using objexec As New DbExecutor(DbExecutor.DbTypeEnum.Mysql, Me.DbConnString)

            Try
                objexec.Open()
                data = objexec.ExecuteDataTable(sqlstring, True)

                objexec.Close()
                Me.Grid1.DataSource = data
                Me.Grid1.Locked = True

            Catch ex As Exception
                objexec.Close()

            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Same as QueryData, but orders by MFD_ID. It is used for tbl_model_file_data.
    ''' </summary>
    Public Sub QueryData2(tablename)

        Dim sqlstring As String = $"SELECT * FROM {tablename} ORDER BY MFD_ID DESC;"

        Dim data As DataTable

        Using objexec As New DbExecutor(DbExecutor.DbTypeEnum.Mysql, Me.DbConnString)

            Try
                objexec.Open()
                data = objexec.ExecuteDataTable(sqlstring, True)

                objexec.Close()
                Me.Grid1.DataSource = data
                Me.Grid1.Locked = True

            Catch ex As Exception
                objexec.Close()

            End Try
        End Using
    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The FTP parameters must be set before a pick or upload reaches FtpFileExists or
        ' FtpUpload2. QueryNameLists must run before a pick, because LoadData iterates the three
        ' dictionaries.
        UtsFtp.InitConnectParams(Me.FtpHost, Me.FtpPort, Me.FtpUser, Me.FtpPwd)
        Me.QueryNameLists()
        ' The first view is the stored pairing table; the editable eight-column layout appears
        ' only after a pick.
        QueryData("tbl_devmode_firmware_info")
    End Sub

    ''' <summary>
    ''' Device XML pick: DEV_INTERFACE must be one of three interface names, compared
    ''' case-insensitively after trimming. The grid pairs this one device with every stored firmware
    ''' and host, and kind 2 routes the publish to UploadDevFile.
    ''' </summary>
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        Dim filepath = SelectXmlFile()
        If String.IsNullOrEmpty(filepath) Then Exit Sub
        Dim DEV_INTERFACE = XmlFieldText(filepath, "DEV_INTERFACE")
        ' For example, " rs485polling " trims and lowercases to a match, while an empty or missing
        ' field never matches.
        If DEV_INTERFACE.Trim.ToLower.Equals("RS485Active".ToLower) OrElse DEV_INTERFACE.Trim.ToLower.Equals("VirtualObject".ToLower) OrElse DEV_INTERFACE.Trim.ToLower.Equals("RS485Polling".ToLower) Then
            Me.ToolStripLabel2.Text = Path.GetFileName(filepath)
            Me.ToolStripLabel2.Tag = 2
            Me.ToolStripLabel1.Tag = filepath
            Dim devDict As Dictionary(Of String, String) = New Dictionary(Of String, String)
            Dim devversion = XmlFieldNumber(filepath, "DEV_DATA_MODEL_VER")
            devDict.Add(Me.ToolStripLabel2.Text, devversion.ToString)

            LoadData(GFirmwareli, GHostli, devDict)
        Else
            MessageBox.Show("请选择正确的xml文件")
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Firmware hex pick: the name must pass IsFirmwareNameValid, and its fourth underscore part is
    ''' read as a two-digit hex version. Kind 3 routes the publish to UploadFirmwareFile.
    ''' </summary>
    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click
        Dim filepath = SelectHexFile()
        If String.IsNullOrEmpty(filepath) Then Exit Sub
        ' The file name without its folder becomes the FTP file name and the firmware key in the
        ' grid.
        Dim FirmwareName = Path.GetFileName(filepath)
        If IsFirmwareNameValid(FirmwareName) Then
            ' This split keeps ".hex" on the last part, but index 3 is the same text that was
            ' validated. For example, "C1F_A_L4_1A_3_M.hex" gives "1A", which Hex2ToInt turns into
            ' 26.
            Dim FirmwareDescript = FirmwareName.Split("_")
            Me.ToolStripLabel2.Text = FirmwareName
            Me.ToolStripLabel2.Tag = 3
            Me.ToolStripLabel1.Tag = filepath
            Dim firmDict As Dictionary(Of String, String) = New Dictionary(Of String, String)
            Dim fileversion = Hex2ToInt(FirmwareDescript(3))

            firmDict.Add(Me.ToolStripLabel2.Text, fileversion.ToString)

            LoadData(firmDict, GHostli, GDevli)
        Else
            MessageBox.Show("请选择正确的固件文件")
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Lowercases the name, removes ".hex", and splits on underscores. The result needs exactly six
    ''' parts: c1f, a, l2 or l4, the version pair, a part that passes IsNumeric, and m or nm. For
    ''' example, "C1F_A_L4_1A_3_M.hex" becomes c1f/a/l4/1a/3/m and is accepted, while a seventh
    ''' part, or "l3" in the third slot, is rejected.
    ''' </summary>
    Private Function IsFirmwareNameValid(FirmwareName As String) As Boolean
        Dim nameli = FirmwareName.ToLower.Replace(".hex", "").Split("_")
        If nameli.Length = 6 AndAlso nameli(1).ToLower.Equals("a") AndAlso nameli(0).ToLower.Equals("c1f") AndAlso
           (nameli(5).ToLower.Equals("m") Or nameli(5).ToLower.Equals("nm")) AndAlso
           (nameli(2).ToLower.Equals("l2") Or nameli(2).ToLower.Equals("l4")) AndAlso
            (IsNumeric(Hex2ToInt(nameli(3))) AndAlso IsNumeric(nameli(4))) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Converts exactly two characters of hex into 0 to 255, for example "1A" → 26 and "FF" → 255.
    ''' Nothing, any other length, or non-hex text gives -1. HexNumber also allows surrounding white
    ''' space, so " A" parses as 10.
    ''' </summary>
    Function Hex2ToInt(ByVal hex2 As String) As Integer
        If hex2 Is Nothing OrElse hex2.Length <> 2 Then
            Return -1
        End If

        Dim result As Byte
        If Byte.TryParse(hex2, Globalization.NumberStyles.HexNumber, Nothing, result) Then
            Return result
        Else
            Return -1 ' 解析失败，返回错误值
        End If
    End Function

    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        ' CInt of an unset Tag is 0, so with no file picked no case matches and nothing is
        ' uploaded, but the reload below still runs.
        Select Case CInt(Me.ToolStripLabel2.Tag)
            Case 1
                UploadHostFile()
            Case 2
                UploadDevFile()
            Case 3
                UploadFirmwareFile()
            Case Is > 3
                MsgBox("发布失败，未设置设备有效固件")
        End Select
        ' The reload runs whatever the outcome, so newly inserted names and versions join the next
        ' pairing. It also replaces the pairing grid with the stored table.
        Me.QueryNameLists()
        Me.QueryData("tbl_devmode_firmware_info")
    End Sub
    ''' <summary>
    ''' Publishes a firmware file. The user confirms, then both uploader (TextBox1) and remark
    ''' (TextBox2) must be filled, and a file of the same name must not already exist under
    ''' \Data\Firmware. After the upload, one pairing row is inserted per grid row, plus one upload
    ''' log row, all in a single transaction.
    ''' </summary>
    Private Sub UploadFirmwareFile()
        If MsgBox("是否填写完设备有效固件", MsgBoxStyle.YesNo, "提示") = MsgBoxResult.No Then Exit Sub
        Dim filepath As String = Me.ToolStripLabel1.Tag
        Dim FtpToPath = $"\Data\Firmware\{Me.ToolStripLabel2.Text}"
        If String.IsNullOrEmpty(Me.TextBox1.Text) Then MsgBox("请填写上传者") : Exit Sub
        If String.IsNullOrEmpty(Me.TextBox2.Text) Then MsgBox("备注不能为空！请填写备注！") : Exit Sub
        If UtsFtp.CreateObject.FtpFileExists(FtpToPath) Then
            MsgBox($"服务器已存在文件<{Me.ToolStripLabel2.Text}>")
            Exit Sub
        End If
        Try
            ' A return of 0 from FtpUpload2 counts as failure. Nothing is written to the database,
            ' and no remote delete is attempted.
            If UtsFtp.CreateObject.FtpUpload2(FtpToPath, filepath) = 0 Then
                MsgBox("文件上传失败!")
                Exit Sub
            Else
                Dim sqlstring As String = ""
                ' The uploader is escaped once here and reused in every statement.
                Dim Author = SqlText(Me.TextBox1.Text.Trim)
                ' All rows of one publish share this millisecond timestamp, which ties the pairing
                ' rows and the log row together.
                Dim UploadDateTime = Now.ToString("yyyy-MM-dd HH:mm:ss.fff")
                Dim Available As Integer = 0
                Dim HostVersion As String
                Dim HostName As String
                Dim FirmwareVersion As String
                Dim FirmwareName As String
                Dim DevName As String
                Dim DevVersion As String
                Dim MD5Val = GetFileMd5(filepath)
                Dim Stringli = New StringBuilder()
                Dim FirmwareDescript = Me.ToolStripLabel2.Text.Split("_")
                Dim PC_MAC = GetMACaddress()
                Dim FilePath_log = "\Data\Firmware\"
                ' Doubling the backslashes makes the MySQL string literal store \Data\Firmware\ as
                ' written, since MySQL reads a single backslash as an escape by default.
                FilePath_log = FilePath_log.Replace("\", "\\")

                ' Starts at 1 to skip the header, and reads cells by the column indexes set in
                ' initdevmodefirmware.
                For i As Integer = 1 To Me.Grid1.Rows - 1
                    HostVersion = Me.Grid1.Cell(i, 1).Text
                    HostName = Me.Grid1.Cell(i, 2).Text
                    FirmwareVersion = Me.Grid1.Cell(i, 3).Text
                    FirmwareName = Me.Grid1.Cell(i, 4).Text
                    DevVersion = Me.Grid1.Cell(i, 5).Text
                    DevName = Me.Grid1.Cell(i, 6).Text
                    ' Either text counts as checked; any other value is stored as FirmwareEnable
                    ' 0.
                    If Me.Grid1.Cell(i, 7).Text.Equals("true") Or Me.Grid1.Cell(i, 7).Text.Equals("1") Then
                        Available = 1
                    Else
                        Available = 0
                    End If
                    ' Each statement ends with a semicolon and CRLF, so the StringBuilder collects
                    ' a multi-statement batch. Every text value goes through SqlText. Available is
                    ' an integer and the timestamp has a fixed format, so neither is escaped.
                    sqlstring = $"INSERT INTO `pelretia_rcu_db`.`tbl_devmode_firmware_info` (`UserName`,`UpTime`,`FirmwareEnable`,`HostVersion`,`HostName`,`FirmwareVersion`,`FirmwareName`,`DevName`,`DevVersion`) VALUES  ('{Author}','{UploadDateTime}',{Available},'{SqlText(HostVersion)}','{SqlText(HostName)}','{SqlText(FirmwareVersion)}','{SqlText(FirmwareName)}','{SqlText(DevName)}','{SqlText(DevVersion)}'  );{vbCrLf}"
                    Stringli.Append(sqlstring)
                Next
                ' Ver uses FirmwareVersion from the last grid row; every row carries the picked
                ' firmware's version. With no grid rows FirmwareVersion stays Nothing, and SqlText
                ' turns that into "". This statement is the last in the batch, so it needs no
                ' trailing separator.
                sqlstring = $"INSERT INTO `pelretia_rcu_db`.`tbl_firmware_upload_logs` (`DateTime`,`AppType`,`FilePath`,`FileName`,`Ver`,`MD5Val`,`Handler`,`Remark`,`PC_MAC`,`PC_NAME`,`IsValid`,`Luncher_Ver`,`HOTEL_ID`,`ROOM_TYPE_ID`) VALUES ('{UploadDateTime}','App_Cfg','{FilePath_log}','{SqlText(Me.ToolStripLabel2.Text)}','{SqlText(FirmwareVersion)}','{MD5Val}','{Author}','{SqlText(Me.TextBox2.Text.Trim)}','{SqlText(PC_MAC)}','{SqlText(System.Environment.UserName)}',1,'C1_L4',0,0)"
                Stringli.Append(sqlstring)
                ' All INSERT statements go as one string in one transaction, so the grid rows and
                ' the log row are stored together or not at all.
                If Not Me.ExecuteInTransaction(Stringli.ToString) Then Throw New Exception("数据库写入失败")
                MsgBox("上传成功")
            End If
        Catch ex As Exception
            ' Nothing was stored, so the file leaves the server again and the upload can be retried.
            UtsFtp.CreateObject.FtpDeleteFile(FtpToPath)
            MsgBox($"文件上传失败!{vbCrLf}{ex.Message}")
        End Try

    End Sub
    ''' <summary>
    ''' Publishes a host XML file the same way as UploadFirmwareFile, but under
    ''' \Data\Model\RCUModel. Instead of an upload log row, it adds one tbl_model_file_data row
    ''' holding the directory, file name, uploader, MD5 and remark.
    ''' </summary>
    Private Sub UploadHostFile()
        If MsgBox("是否填写完设备有效固件", MsgBoxStyle.YesNo, "提示") = MsgBoxResult.No Then Exit Sub
        Dim filepath As String = Me.ToolStripLabel1.Tag
        Dim FtpToPath = $"\Data\Model\RCUModel\{Me.ToolStripLabel2.Text}"
        If String.IsNullOrEmpty(Me.TextBox1.Text) Then MsgBox("请填写上传者") : Exit Sub
        If String.IsNullOrEmpty(Me.TextBox2.Text) Then MsgBox("备注不能为空！请填写备注！") : Exit Sub
        If UtsFtp.CreateObject.FtpFileExists(FtpToPath) Then
            MsgBox($"服务器已存在文件<{Me.ToolStripLabel2.Text}>")
            Exit Sub
        End If
        Try
            If UtsFtp.CreateObject.FtpUpload2(FtpToPath, filepath) = 0 Then
                MsgBox("文件上传失败!")
                Exit Sub
            Else
                Dim sqlstring As String = ""
                Dim Author = SqlText(Me.TextBox1.Text.Trim)
                Dim UploadDateTime = Now.ToString("yyyy-MM-dd HH:mm:ss.fff")
                Dim Available As Integer = 0
                Dim HostVersion As String
                Dim HostName As String
                Dim FirmwareVersion As String
                Dim FirmwareName As String
                Dim DevName As String
                Dim DevVersion As String
                Dim MD5Val = GetFileMd5(filepath)
                Dim Stringli = New StringBuilder()

                For i As Integer = 1 To Me.Grid1.Rows - 1
                    HostVersion = Me.Grid1.Cell(i, 1).Text
                    HostName = Me.Grid1.Cell(i, 2).Text
                    FirmwareVersion = Me.Grid1.Cell(i, 3).Text
                    FirmwareName = Me.Grid1.Cell(i, 4).Text
                    DevVersion = Me.Grid1.Cell(i, 5).Text
                    DevName = Me.Grid1.Cell(i, 6).Text
                    If Me.Grid1.Cell(i, 7).Text.Equals("true") Or Me.Grid1.Cell(i, 7).Text.Equals("1") Then
                        Available = 1
                    Else
                        Available = 0
                    End If

                    sqlstring = $"INSERT INTO `pelretia_rcu_db`.`tbl_devmode_firmware_info` (`UserName`,`UpTime`,`FirmwareEnable`,`HostVersion`,`HostName`,`FirmwareVersion`,`FirmwareName`,`DevName`,`DevVersion`) VALUES  ('{Author}','{UploadDateTime}',{Available},'{SqlText(HostVersion)}','{SqlText(HostName)}','{SqlText(FirmwareVersion)}','{SqlText(FirmwareName)}','{SqlText(DevName)}','{SqlText(DevVersion)}'  );{vbCrLf}"
                    Stringli.Append(sqlstring)
                Next
                ' The directory is written with doubled backslashes for the same reason as
                ' FilePath_log. The remaining descriptive columns are stored as empty strings.
                sqlstring = $"INSERT INTO `pelretia_rcu_db`.`tbl_model_file_data` (`Available`,`Directory`,`XML_FileName`,`UploadDateTime`,`Author`,`XLM_MD5`,`Remark`,`Brand`,`ModelNo`,`ModelName`,`Description`,`Image`,`DAT_FileName`,`Version`,`DAT_MD5`,`PartNumber`) VALUES (1,'{$"\Data\Model\RCUModel".Replace("\", "\\")}','{SqlText(Me.ToolStripLabel2.Text)}','{UploadDateTime}','{Author}','{MD5Val}','{SqlText(Me.TextBox2.Text.Trim)}','','','','','','','','','');"
                Stringli.Append(sqlstring)
                If Not Me.ExecuteInTransaction(Stringli.ToString) Then Throw New Exception("数据库写入失败")
                MsgBox("上传成功")
            End If
        Catch ex As Exception
            ' Nothing was stored, so the file leaves the server again and the upload can be retried.
            UtsFtp.CreateObject.FtpDeleteFile(FtpToPath)
            MsgBox($"文件上传失败!{vbCrLf}{ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Queries WMI for adapter configurations and keeps the MAC of the last adapter with IPEnabled
    ''' set. With several such adapters, the result depends on enumeration order; with none, it is
    ''' "".
    ''' </summary>
    Public Function GetMACaddress() As String
        Dim m_mac As String = ""
        Dim m_cap As String = ""
        Dim comReg = New ManagementObjectSearcher("select * from win32_NetworkAdapterConfiguration") ' 查询win32_NetworkAdapterConfiguration
        Dim comInfo = comReg.Get

        For Each oName In comInfo
            Dim obj As ManagementObject = oName
            If CBool(obj("IPEnabled")) Then ' 判断网卡IP是否可用
                m_cap = obj.Properties("caption").Value.ToString
                m_mac = obj.Properties("MACAddress").Value.ToString
            End If
        Next ' 得到物理网卡地址
        GetMACaddress = m_mac

    End Function

    ''' <summary>
    ''' Publishes a device XML file like UploadHostFile, but under \Data\Model\485Model, and records
    ''' that directory in tbl_model_file_data.
    ''' </summary>
    Private Sub UploadDevFile()
        If MsgBox("是否填写完设备有效固件", MsgBoxStyle.YesNo, "提示") = MsgBoxResult.No Then Exit Sub
        Dim filepath As String = Me.ToolStripLabel1.Tag
        Dim FtpToPath = $"\Data\Model\485Model\{Me.ToolStripLabel2.Text}"
        If String.IsNullOrEmpty(Me.TextBox1.Text) Then MsgBox("请填写上传者") : Exit Sub
        If String.IsNullOrEmpty(Me.TextBox2.Text) Then MsgBox("备注不能为空！请填写备注！") : Exit Sub
        If UtsFtp.CreateObject.FtpFileExists(FtpToPath) Then
            MsgBox($"服务器已存在文件<{Me.ToolStripLabel2.Text}>")
            Exit Sub
        End If
        Try
            If UtsFtp.CreateObject.FtpUpload2(FtpToPath, filepath) = 0 Then
                MsgBox("文件上传失败!")
                Exit Sub
            Else


                Dim sqlstring As String = ""
                Dim Author = SqlText(Me.TextBox1.Text.Trim)
                Dim UploadDateTime = Now.ToString("yyyy-MM-dd HH:mm:ss.fff")
                Dim Available As Integer = 0
                Dim HostVersion As String
                Dim HostName As String
                Dim FirmwareVersion As String
                Dim FirmwareName As String
                Dim DevName As String
                Dim DevVersion As String
                Dim MD5Val = GetFileMd5(filepath)
                Dim Stringli = New StringBuilder()

                For i As Integer = 1 To Me.Grid1.Rows - 1
                    HostVersion = Me.Grid1.Cell(i, 1).Text
                    HostName = Me.Grid1.Cell(i, 2).Text
                    FirmwareVersion = Me.Grid1.Cell(i, 3).Text
                    FirmwareName = Me.Grid1.Cell(i, 4).Text
                    DevVersion = Me.Grid1.Cell(i, 5).Text
                    DevName = Me.Grid1.Cell(i, 6).Text
                    If Me.Grid1.Cell(i, 7).Text.Equals("true") Or Me.Grid1.Cell(i, 7).Text.Equals("1") Then
                        Available = 1
                    Else
                        Available = 0
                    End If

                    sqlstring = $"INSERT INTO `pelretia_rcu_db`.`tbl_devmode_firmware_info` (`UserName`,`UpTime`,`FirmwareEnable`,`HostVersion`,`HostName`,`FirmwareVersion`,`FirmwareName`,`DevName`,`DevVersion`) VALUES  ('{Author}','{UploadDateTime}',{Available},'{SqlText(HostVersion)}','{SqlText(HostName)}','{SqlText(FirmwareVersion)}','{SqlText(FirmwareName)}','{SqlText(DevName)}','{SqlText(DevVersion)}'  );{vbCrLf}"
                    Stringli.Append(sqlstring)
                Next
                sqlstring = $"INSERT INTO `pelretia_rcu_db`.`tbl_model_file_data` (`Available`,`Directory`,`XML_FileName`,`UploadDateTime`,`Author`,`XLM_MD5`,`Remark`,`Brand`,`ModelNo`,`ModelName`,`Description`,`Image`,`DAT_FileName`,`Version`,`DAT_MD5`,`PartNumber`) VALUES (1,'{$"\Data\Model\485Model".Replace("\", "\\")}','{SqlText(Me.ToolStripLabel2.Text)}','{UploadDateTime}','{Author}','{MD5Val}','{SqlText(Me.TextBox2.Text.Trim)}','','','','','','','','','');"
                Stringli.Append(sqlstring)
                If Not Me.ExecuteInTransaction(Stringli.ToString) Then Throw New Exception("数据库写入失败")
                MsgBox("上传成功")
            End If
        Catch ex As Exception
            ' Nothing was stored, so the file leaves the server again and the upload can be retried.
            UtsFtp.CreateObject.FtpDeleteFile(FtpToPath)
            MsgBox($"文件上传失败!{vbCrLf}{ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Reads the whole file into memory and hashes it with MD5. BitConverter gives text like
    ''' "AB-01-…", so removing the dashes and uppercasing yields a 32-character uppercase hex
    ''' string. A missing or locked file throws, and the upload methods' Catch handles that.
    ''' </summary>
    Public Function GetFileMd5(filePath As String) As String
        Dim Bytes() As Byte
        Bytes = System.IO.File.ReadAllBytes(filePath)
        Dim byteA As Byte() = System.Security.Cryptography.MD5.Create().ComputeHash(Bytes)
        Dim md5 As String = BitConverter.ToString(byteA)
        Return md5.Replace("-", "").ToUpper()
    End Function

    ''' <summary>
    ''' Escapes a value for a single-quoted MySQL literal: Nothing becomes "", backslashes are
    ''' doubled, then quotes are doubled. For example, O'Brien\x becomes O''Brien\\x.
    ''' </summary>
    Private Function SqlText(value As String) As String
        If value Is Nothing Then Return ""
        Return value.Replace("\", "\\").Replace("'", "''")
    End Function

    ''' <summary>
    ''' Runs the whole batch through ExecuteDataTable between BeginTransaction and
    ''' CommitTransaction, and discards the returned table. Empty input returns False without
    ''' touching the database. A failure while running rolls back and returns False. Open sits
    ''' outside the Try, so a connection failure throws to the caller, whose Catch then deletes the
    ''' uploaded file.
    ''' </summary>
    Public Function ExecuteInTransaction(insertSql As String) As Boolean
        If String.IsNullOrEmpty(insertSql) Then Return False
        Dim data As DataTable
        Using oExec = New DbExecutor(DbExecutor.DbTypeEnum.Mysql, Me.DbConnString)
            oExec.Open()
            Try
                oExec.BeginTransaction()
                data = oExec.ExecuteDataTable(insertSql, True)
                oExec.CommitTransaction()
            Catch ex As Exception
                oExec.RollbackTransaction()
                oExec.Close()
                Return False
            End Try
            oExec.Close()
        End Using
        Return True
    End Function

    ''' <summary>
    ''' Publishes a base model XML without building any grid. Any XML file is accepted; it is
    ''' uploaded under \Data\Model\BaseModel and recorded as a single tbl_model_file_data row.
    ''' </summary>
    Private Sub Button16_Click(sender As Object, e As EventArgs) Handles Button16.Click
        Dim filepath = SelectXmlFile()
        ' Unlike the other picks, a cancelled dialog here shows a message.
        If String.IsNullOrEmpty(filepath) Then MsgBox("请选择正确的xml文件") : Exit Sub
        If String.IsNullOrEmpty(Me.TextBox1.Text) Then MsgBox("请填写上传者") : Exit Sub
        If String.IsNullOrEmpty(Me.TextBox2.Text) Then MsgBox("备注不能为空！请填写备注！") : Exit Sub

        Dim FileName = Path.GetFileName(filepath)
        Dim UploadDateTime = Now.ToString("yyyy-MM-dd HH:mm:ss.fff")
        Dim MD5Val = GetFileMd5(filepath)
        Dim Author = SqlText(Me.TextBox1.Text.Trim)
        Dim sqlstring As String
        Dim Stringli = New StringBuilder()
        Dim FtpToPath As String = $"\Data\Model\BaseModel\{FileName}"
        If UtsFtp.CreateObject.FtpFileExists(FtpToPath) Then
            MsgBox($"服务器已存在文件<{FileName}>")
            Exit Sub
        End If
        Try
            If UtsFtp.CreateObject.FtpUpload2(FtpToPath, filepath) = 0 Then
                ' An upload that returns 0 ends here with no message and no database write.
                Exit Sub
            Else
                sqlstring = $"INSERT INTO `pelretia_rcu_db`.`tbl_model_file_data` (`Available`,`Directory`,`XML_FileName`,`UploadDateTime`,`Author`,`XLM_MD5`,`Remark`,`Brand`,`ModelNo`,`ModelName`,`Description`,`Image`,`DAT_FileName`,`Version`,`DAT_MD5`,`PartNumber`) VALUES (1,'{$"\Data\Model\BaseModel".Replace("\", "\\")}','{SqlText(FileName)}','{UploadDateTime}','{Author}','{MD5Val}','{SqlText(Me.TextBox2.Text.Trim)}','','','','','','','','','');"
                Stringli.Append(sqlstring)
                If Not Me.ExecuteInTransaction(Stringli.ToString) Then Throw New Exception("数据库写入失败")
                MsgBox("上传成功")
            End If
        Catch ex As Exception
            ' Nothing was stored, so the file leaves the server again and the upload can be retried.
            UtsFtp.CreateObject.FtpDeleteFile(FtpToPath)
            MsgBox($"文件上传失败!{vbCrLf}{ex.Message}")
        End Try

    End Sub

    ''' <summary>
    ''' All three buttons reload the name lists and show the pairing table.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button9.Click, Button5.Click, Button4.Click
        Me.QueryNameLists()
        QueryData("tbl_devmode_firmware_info")
    End Sub

    ''' <summary>
    ''' All four buttons show the model file table ordered by MFD_ID.
    ''' </summary>
    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click, Button6.Click, Button3.Click, Button14.Click
        QueryData2("tbl_model_file_data")
    End Sub
End Class
