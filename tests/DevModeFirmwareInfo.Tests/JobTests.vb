''' <summary>
''' One test for each job of the program, run through its Sub Main against the MariaDB and FTP
''' server that services.sh starts.
''' </summary>
Public Class JobTests
    ''' <summary>
    ''' Two rows share one host name, with versions 3 and 5 in that insert order, before the window
    ''' opens; the last assert expects the host map to hold "3", the version of the earlier row.
    ''' </summary>
    <Fact>
    Public Sub Start_ShowsTheTableNewestFirstAndTheEarliestVersionOfEachName()
        Using driver As New ProgramDriver()
            Dim host = $"start_host_{driver.Number}.xml"
            ProgramDriver.Query("INSERT INTO tbl_devmode_firmware_info (HostName, HostVersion) VALUES (@p0, '3'), (@p0, '5')", host)
            ' This is read after the insert, so the expected count and top ID include the two new
            ' rows; ID DESC puts the newest first, matching the grid's first data row.
            Dim table = ProgramDriver.Query("SELECT ID FROM tbl_devmode_firmware_info ORDER BY ID DESC")
            driver.Run(
                Sub()
                    ' Grid.Rows counts the header row as well, so a table of n rows shows as n + 1
                    ' grid rows.
                    Assert.Equal(table.Rows.Count + 1, driver.Grid.Rows)
                    Assert.Equal(table.Rows(0)("ID").ToString(), driver.Grid.Cell(1, 0).Text)
                    Assert.True(driver.Grid.Locked)
                    Assert.Equal("3", driver.Window.GHostli(host))
                End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub PickHost_PairsItWithEveryKnownFirmwareAndDevice()
        Using driver As New ProgramDriver()
            ' SeedCombination adds one known host, firmware and device carrying this test's
            ' number, so the lists the pick pairs with are not empty.
            driver.SeedCombination()
            ' The DEV_NAME value has padding and mixed case. ModelXml also writes
            ' DEV_DATA_MODEL_VER 7, the version expected in column 1.
            Dim hostFile = driver.WriteFile($"host_{driver.Number}.xml", ProgramDriver.ModelXml("DEV_NAME", " PELRETIA_C12 "))
            driver.FilesToPick.Enqueue(hostFile)
            driver.Run(
                Sub()
                    driver.Click("Button1")
                    ' The picked host is paired with each known firmware and device, so the rows
                    ' expected are the firmware count times the device count.
                    AssertPicked(driver, hostFile, driver.Window.GFirmwareli.Count * driver.Window.GDevli.Count, 1, "7")
                End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub PickDevice_PairsItWithEveryKnownFirmwareAndHost()
        Using driver As New ProgramDriver()
            driver.SeedCombination()
            Dim deviceFile = driver.WriteFile($"dev_{driver.Number}.xml", ProgramDriver.ModelXml("DEV_INTERFACE", "virtualobject"))
            driver.FilesToPick.Enqueue(deviceFile)
            driver.Run(
                Sub()
                    driver.Click("Button8")
                    ' For a device, the version is in column 5 and the name in column 6.
                    AssertPicked(driver, deviceFile, driver.Window.GFirmwareli.Count * driver.Window.GHostli.Count, 5, "7")
                End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub PickFirmware_ReadsItsVersionAsHexAndPairsItWithEveryKnownHostAndDevice()
        Using driver As New ProgramDriver()
            driver.SeedCombination()
            ' The 1A part of the name, read as hex, gives 26 (1×16 + 10), the version expected in
            ' column 3.
            Dim firmwareFile = driver.WriteFile($"C1F_A_L4_1A_{driver.Number}_M.HEX", ":00000001FF")
            driver.FilesToPick.Enqueue(firmwareFile)
            driver.Run(
                Sub()
                    driver.Click("Button12")
                    AssertPicked(driver, firmwareFile, driver.Window.GHostli.Count * driver.Window.GDevli.Count, 3, "26")
                End Sub)
        End Using
    End Sub

    ''' <summary>
    ''' The toolbar shows the picked file's name, and every grid row holds it, with its version in
    ''' the column before, and is ticked valid.
    ''' </summary>
    Private Shared Sub AssertPicked(driver As ProgramDriver, pickedFile As String, expectedRows As Integer, versionColumn As Integer, version As String)
        Dim name = Path.GetFileName(pickedFile)
        Assert.Equal(name, driver.ToolStripItem("ToolStripLabel2").Text)
        ' This keeps the check from passing with no rows, since a For loop from 1 to 0 would
        ' assert nothing.
        Assert.True(expectedRows > 0)
        Assert.Equal(expectedRows + 1, driver.Grid.Rows)
        ' Column 7 is the validity column, and the loop expects it ticked on every row.
        Assert.Equal({"序号", "是否有效"}, {driver.Grid.Cell(0, 0).Text, driver.Grid.Cell(0, 7).Text})
        For row = 1 To expectedRows
            ' A checkbox cell reads "1" when ticked, so "1" here means the row is marked valid.
            Assert.Equal({version, name, "1"}, {driver.Grid.Cell(row, versionColumn).Text, driver.Grid.Cell(row, versionColumn + 1).Text, driver.Grid.Cell(row, 7).Text})
        Next
    End Sub

    <Fact>
    Public Sub UploadHost_StoresTheFileItsModelRowAndTheTickedCombinations()
        Using driver As New ProgramDriver()
            Dim hostFile = driver.WriteFile($"host_{driver.Number}.xml", ProgramDriver.ModelXml("DEV_NAME", "pelretia_c12"))
            PickAndUpload(driver, "Button1", hostFile, "Data/Model/RCUModel", "HostName")
            ' The stored directory uses backslashes, while the FTP check uses the forward-slash
            ' path under FtpRoot.
            AssertModelRow(hostFile, "\Data\Model\RCUModel", "alice", "upload remark")
        End Using
    End Sub

    <Fact>
    Public Sub UploadDevice_StoresTheFileItsModelRowAndTheTickedCombinations()
        Using driver As New ProgramDriver()
            Dim deviceFile = driver.WriteFile($"dev_{driver.Number}.xml", ProgramDriver.ModelXml("DEV_INTERFACE", "RS485Polling"))
            PickAndUpload(driver, "Button8", deviceFile, "Data/Model/485Model", "DevName")
            AssertModelRow(deviceFile, "\Data\Model\485Model", "alice", "upload remark")
        End Using
    End Sub

    <Fact>
    Public Sub UploadFirmware_StoresTheFileItsLogRowWithThisMachinesMacAndTheTickedCombinations()
        Using driver As New ProgramDriver()
            Dim firmwareFile = driver.WriteFile($"C1F_A_L4_1A_{driver.Number}_M.HEX", ":00000001FF")
            PickAndUpload(driver, "Button12", firmwareFile, "Data/Firmware", "FirmwareName")
            Dim log = ProgramDriver.Query("SELECT FilePath, Ver, MD5Val, Handler, Remark, PC_MAC FROM tbl_firmware_upload_logs WHERE FileName = @p0", Path.GetFileName(firmwareFile))
            Assert.Equal({"\Data\Firmware\", "26", Md5(firmwareFile), "alice", "upload remark"}, log.Rows.Cast(Of DataRow).Single().ItemArray.Take(5).Select(Function(v) v.ToString()))
            Dim macs = Directory.GetDirectories("/sys/class/net").Select(Function(d) File.ReadAllText(Path.Combine(d, "address")).Trim().ToUpper())
            Assert.Contains(log.Rows(0)("PC_MAC").ToString(), macs.Where(Function(mac) mac <> "00:00:00:00:00:00"))
        End Using
    End Sub

    ''' <summary>
    ''' Picks the file and uploads it with a user name too long for the database, which must fail
    ''' and leave the file off the server. Then picks it again, unticks the first grid row, uploads,
    ''' and checks the copy on the FTP server and that each grid row is stored once, FirmwareEnable 0
    ''' for the unticked row alone.
    ''' </summary>
    Private Shared Sub PickAndUpload(driver As ProgramDriver, pickButton As String, pickedFile As String, ftpFolder As String, nameColumn As String)
        driver.SeedCombination()
        driver.FilesToPick.Enqueue(pickedFile)
        ' The path is queued twice because the pick button is clicked twice, and each file dialog
        ' takes one path.
        driver.FilesToPick.Enqueue(pickedFile)
        Dim rows = 0
        Dim unticked As String() = Nothing
        driver.Run(
            Sub()
                driver.Click(pickButton)
                ' This upload uses a user name longer than the database allows, so it must end in
                ' the refusal message.
                driver.Upload(TooLongUser, "upload remark")
                driver.Click(pickButton)
                ' The row count is taken after the second pick and before unticking, less the
                ' header row.
                rows = driver.Grid.Rows - 1
                ' Writing "0" to a checkbox cell unticks it.
                driver.Grid.Cell(1, 7).Text = "0"
                ' Columns 2, 4 and 6 hold the host, firmware and device names, in the order the
                ' SELECT below reads them.
                unticked = {driver.Grid.Cell(1, 2).Text, driver.Grid.Cell(1, 4).Text, driver.Grid.Cell(1, 6).Text}
                driver.Upload("alice", "upload remark")
            End Sub)
        ' The messages are checked in order: a prompt before each upload, the refusal for the long
        ' user, then success.
        Assert.Equal({"是否填写完设备有效固件", RefusedByDatabase, "是否填写完设备有效固件", "上传成功"}, driver.Messages)
        Dim name = Path.GetFileName(pickedFile)
        Assert.Equal(File.ReadAllBytes(pickedFile), File.ReadAllBytes(Path.Combine(ProgramDriver.FtpRoot, ftpFolder, name)))
        ' Filtering on UserName 'alice' keeps only the rows of the second, successful upload.
        Dim stored = ProgramDriver.Query($"SELECT HostName, FirmwareName, DevName, FirmwareEnable FROM tbl_devmode_firmware_info WHERE {nameColumn} = @p0 AND UserName = 'alice'", name)
        Assert.Equal(rows, stored.Rows.Count)
        Dim disabled = stored.Rows.Cast(Of DataRow).Where(Function(r) CInt(r("FirmwareEnable")) = 0).ToList()
        ' Exactly one stored row may have FirmwareEnable 0, and its three names must be those of
        ' the unticked grid row.
        Assert.Equal(unticked, disabled.Single().ItemArray.Take(3).Select(Function(v) v.ToString()))
    End Sub

    <Fact>
    Public Sub UploadBaseModel_StoresTheFileAndItsModelRowWithUserAndRemarkAsTyped()
        Using driver As New ProgramDriver()
            Dim baseFile = driver.WriteFile($"base_{driver.Number}.xml", "<Base/>")
            driver.FilesToPick.Enqueue(baseFile)
            ' Two paths are queued because Button16 is clicked twice, and each click opens one
            ' file dialog.
            driver.FilesToPick.Enqueue(baseFile)
            driver.Run(
                Sub()
                    ' The remark and the later user name both contain a quote and a backslash, and
                    ' AssertModelRow expects them stored unchanged.
                    driver.Control(Of TextBox)("TextBox2").Text = "it's C:\tmp"
                    driver.Control(Of TextBox)("TextBox1").Text = TooLongUser
                    driver.Click("Button16")
                    driver.Control(Of TextBox)("TextBox1").Text = "O'Brien\x"
                    driver.Click("Button16")
                End Sub)
            ' Only two messages are expected here, with no prompt before either upload.
            Assert.Equal({RefusedByDatabase, "上传成功"}, driver.Messages)
            Assert.Equal(File.ReadAllBytes(baseFile), File.ReadAllBytes(Path.Combine(ProgramDriver.FtpRoot, "Data/Model/BaseModel", Path.GetFileName(baseFile))))
            AssertModelRow(baseFile, "\Data\Model\BaseModel", "O'Brien\x", "it's C:\tmp")
        End Using
    End Sub

    ''' <summary>
    ''' Longer than the Author and UserName columns, so the database refuses the upload's rows.
    ''' </summary>
    Private Shared ReadOnly TooLongUser As New String("u"c, 65)
    ''' <summary>
    ''' vbCrLf splits the message box text into two lines.
    ''' </summary>
    Private Const RefusedByDatabase As String = "文件上传失败!" & vbCrLf & "数据库写入失败"

    Private Shared Sub AssertModelRow(modelFile As String, directory As String, author As String, remark As String)
        Dim model = ProgramDriver.Query("SELECT Directory, XLM_MD5, Author, Remark, Available FROM tbl_model_file_data WHERE XML_FileName = @p0", Path.GetFileName(modelFile))
        ' Every column is compared as text, so Available must read "1".
        Assert.Equal({directory, Md5(modelFile), author, remark, "1"}, model.Rows.Cast(Of DataRow).Single().ItemArray.Select(Function(v) v.ToString()))
    End Sub

    Private Shared Function Md5(filePath As String) As String
        ' BitConverter gives pairs such as "AB-01", and removing the dashes leaves uppercase hex
        ' like "AB01", the form expected in the MD5 columns.
        Return BitConverter.ToString(Security.Cryptography.MD5.Create().ComputeHash(File.ReadAllBytes(filePath))).Replace("-", "")
    End Function

    <Fact>
    Public Sub PreviewDevicesAndFirmware_ReloadsTheListsAndShowsTheTable()
        Using driver As New ProgramDriver()
            driver.Run(
                Sub()
                    For Each button In {"Button4", "Button5", "Button9"}
                        ' Button3 is one of the buttons that show the model table with its MFD_ID
                        ' header, so the ID header checked below proves the next button replaced
                        ' it.
                        driver.Click("Button3")
                        ' Each pass seeds a fresh row and deletes it at the end, so at most one
                        ' seeded row is in the table at a time and MAX(ID) is that pass's seed.
                        driver.SeedCombination()
                        driver.Click(button)
                        Dim newest = ProgramDriver.Query("SELECT MAX(ID) FROM tbl_devmode_firmware_info").Rows(0)(0).ToString()
                        Assert.Equal({"ID", newest}, {driver.Grid.Cell(0, 0).Text, driver.Grid.Cell(1, 0).Text})
                        ' The seeded device name appearing in the list shows the button reloaded
                        ' the lists after the seed.
                        Assert.Contains($"seed_dev_{driver.Number}.xml", driver.Window.GDevli.Keys)
                        ProgramDriver.Query("DELETE FROM tbl_devmode_firmware_info WHERE ID = @p0", newest)
                    Next
                End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub PreviewModelFiles_ShowsTheModelTableNewestFirst()
        Using driver As New ProgramDriver()
            ' The model row is inserted before the window starts, so its MFD_ID is the newest one
            ' the grid should show first.
            ProgramDriver.Query("INSERT INTO tbl_model_file_data (XML_FileName) VALUES (@p0)", $"preview_{driver.Number}.xml")
            Dim newest = ProgramDriver.Query("SELECT MAX(MFD_ID) FROM tbl_model_file_data").Rows(0)(0).ToString()
            driver.Run(
                Sub()
                    For Each button In {"Button3", "Button6", "Button10", "Button14"}
                        ' Button4 shows the table with the ID header first, so each button's
                        ' MFD_ID header proves it swapped the grid's content.
                        driver.Click("Button4")
                        driver.Click(button)
                        Assert.Equal({"MFD_ID", newest}, {driver.Grid.Cell(0, 0).Text, driver.Grid.Cell(1, 0).Text})
                        Assert.True(driver.Grid.Locked)
                    Next
                End Sub)
        End Using
    End Sub
End Class
