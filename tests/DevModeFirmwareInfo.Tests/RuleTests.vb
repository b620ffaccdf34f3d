''' <summary>
''' The rules, branches and error paths that the jobs rest on.
''' </summary>
Public Class RuleTests
    <Fact>
    Public Sub XmlFields_GiveWholeNumbersOnlyAndZeroOrEmptyForWhatIsMissing()
        Using driver As New ProgramDriver()
            Dim form As New Form1()
            ' The version tag sits inside a nested element and the name carries spaces on both
            ' sides, so these checks show that fields are found below the root and that text comes
            ' back untrimmed.
            Dim fieldFile = Function(value As String) driver.WriteFile($"field_{value}.xml", $"<Model><A><VER>{value}</VER></A><NAME> Pelretia_C12 </NAME></Model>")
            Assert.Equal(12, form.XmlFieldNumber(fieldFile("12"), "VER"))
            Assert.Equal(12, form.XmlFieldNumber(fieldFile("12.0"), "VER"))
            ' A value of 12.0 still gives 12, but 12.5 gives 0, so only values that are whole
            ' numbers count.
            Assert.Equal(0, form.XmlFieldNumber(fieldFile("12.5"), "VER"))
            Assert.Equal(0, form.XmlFieldNumber(fieldFile("12"), "OTHER"))
            Assert.Equal(" Pelretia_C12 ", form.XmlFieldText(fieldFile("1"), "NAME"))
            Assert.Equal("", form.XmlFieldText(fieldFile("1"), "OTHER"))
            ' A file that is not well-formed XML gives the same results as a missing field: 0 for
            ' a number and an empty string for text.
            Dim broken = driver.WriteFile("broken.xml", "<Model>")
            Assert.Equal(0, form.XmlFieldNumber(broken, "VER"))
            Assert.Equal("", form.XmlFieldText(broken, "NAME"))
        End Using
    End Sub

    <Fact>
    Public Sub Hex2ToInt_ReadsExactlyTwoHexDigits()
        Dim form As New Form1()
        ' Case does not matter ("ff" gives 255), while a single digit, a non-hex character or
        ' Nothing all give -1.
        Assert.Equal({26, 255, -1, -1, -1}, {form.Hex2ToInt("1A"), form.Hex2ToInt("ff"), form.Hex2ToInt("1"), form.Hex2ToInt("G1"), form.Hex2ToInt(Nothing)})
    End Sub

    <Fact>
    Public Sub PickFirmware_TakesOnlyNamesThatFollowTheRule()
        Using driver As New ProgramDriver()
            driver.SeedCombination()
            ' Each of the first five names differs from the accepted pattern in one part. The last
            ' name is accepted even though it is all lower case.
            For Each name In {"C1F_A_L3_1A_{0}_M.HEX", "C1F_B_L4_1A_{0}_M.HEX", "C1F_A_L4_1A_{0}X_M.HEX", "C1F_A_L4_1A_{0}_X.HEX", "C1F_A_L4_1A_{0}.HEX", "c1f_a_l2_ff_{0}_nm.hex"}
                driver.FilesToPick.Enqueue(driver.WriteFile(String.Format(name, driver.Number), ""))
            Next
            driver.Run(
                Sub()
                    ' Each click takes the next queued file, so the loop runs exactly once per
                    ' file.
                    For i = 1 To driver.FilesToPick.Count
                        driver.Click("Button12")
                    Next
                    Assert.Equal(Enumerable.Repeat("请选择正确的固件文件", 5), driver.Messages)
                    Assert.Equal($"c1f_a_l2_ff_{driver.Number}_nm.hex", driver.ToolStripItem("ToolStripLabel2").Text)
                    ' The two-digit "ff" part of the accepted name shows up in the grid as 255,
                    ' the same value Hex2ToInt gives.
                    Assert.Equal("255", driver.Grid.Cell(1, 3).Text)
                End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub PickModel_RefusesAnXmlOfAnotherKind()
        Using driver As New ProgramDriver()
            driver.SeedCombination()
            driver.FilesToPick.Enqueue(driver.WriteFile("host.xml", ProgramDriver.ModelXml("DEV_NAME", "pelretia_c13")))
            driver.FilesToPick.Enqueue(driver.WriteFile("dev.xml", ProgramDriver.ModelXml("DEV_INTERFACE", "RS232")))
            driver.Run(
                Sub()
                    driver.Click("Button1")
                    driver.Click("Button8")
                    Assert.Equal({"请选择正确的xml文件", "请选择正确的xml文件"}, driver.Messages)
                    Assert.True(String.IsNullOrEmpty(driver.ToolStripItem("ToolStripLabel2").Text))
                    ' Neither file is accepted, so no name reaches the status label and the grid
                    ' stays locked.
                    Assert.True(driver.Grid.Locked)
                End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub Upload_StopsOnNoWithoutUserOrRemarkAndForANameAlreadyOnTheServer()
        Using driver As New ProgramDriver()
            driver.SeedCombination()
            Dim hostFile = driver.WriteFile($"host_{driver.Number}.xml", ProgramDriver.ModelXml("DEV_NAME", "pelretia_c12"))
            driver.FilesToPick.Enqueue(hostFile)
            driver.FilesToPick.Enqueue(hostFile)
            ' Rows are counted by HostName, which holds only the picked file's name without its
            ' folder.
            Dim countRows = Function() ProgramDriver.Query("SELECT COUNT(*) FROM tbl_devmode_firmware_info WHERE HostName = @p0", Path.GetFileName(hostFile)).Rows(0)(0)
            driver.Run(
                Sub()
                    ' With nothing picked, the upload stops before it asks for confirmation, so no
                    ' message appears at all.
                    driver.Upload("alice", "before any pick")
                    Assert.Empty(driver.Messages)
                    driver.Click("Button1")
                    driver.ConfirmButton = "No"
                    driver.Upload("alice", "answered no")
                    driver.ConfirmButton = "Yes"
                    driver.Upload("", "no user")
                    driver.Upload("alice", "")
                    ' The confirmation prompt comes before the uploader check and before the
                    ' remark check, so each of those refusals is preceded by the prompt.
                    Assert.Equal({"是否填写完设备有效固件", "是否填写完设备有效固件", "请填写上传者", "是否填写完设备有效固件", "备注不能为空！请填写备注！"}, driver.Messages)
                    Assert.Equal(0L, countRows())
                    Assert.False(File.Exists(Path.Combine(ProgramDriver.FtpRoot, "Data/Model/RCUModel", Path.GetFileName(hostFile))))
                    ' Each refused upload reloads the grid with the table, so the file is picked again.
                    driver.Click("Button1")
                    driver.Upload("alice", "first")
                    ' The count after the first good upload is the baseline for checking that the
                    ' duplicate adds no row.
                    Dim stored = countRows()
                    driver.Messages.Clear()
                    driver.Upload("alice", "again")
                    Assert.Equal({"是否填写完设备有效固件", $"服务器已存在文件<{Path.GetFileName(hostFile)}>"}, driver.Messages)
                    Assert.Equal(stored, countRows())
                End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub InsertBatch_WithAFailingStatementLeavesNoRow()
        Dim form As New Form1 With {.DbConnString = Configuration.ConfigurationManager.AppSettings("DbConnString")}
        ' The ticks make the user name unique, so the count only sees rows from this run.
        Dim user = $"batch_{DateTime.Now.Ticks}"
        ' The two statements are joined by CRLF, and the second one fails. The False result and
        ' the zero count show that the first insert is rolled back as well.
        Dim batch = $"INSERT INTO tbl_devmode_firmware_info (UserName) VALUES ('{user}');{vbCrLf}INSERT INTO no_such_table VALUES (1);"
        Assert.False(form.ExecuteInTransaction(batch))
        Assert.Equal(0L, ProgramDriver.Query("SELECT COUNT(*) FROM tbl_devmode_firmware_info WHERE UserName = @p0", user).Rows(0)(0))
    End Sub

    <Fact>
    Public Sub Start_WithTheDatabaseDownOpensAnEmptyWindow()
        ' Port 1 refuses the connection, so the window starts with empty lists and a grid holding
        ' only one row.
        Using form As New Form1 With {.DbConnString = "Server=127.0.0.1;Port=1;Database=pelretia_rcu_db;Uid=nobody;Pwd=none;"}
            form.Show()
            Assert.Empty(form.GHostli)
            Assert.Empty(form.GFirmwareli)
            Assert.Empty(form.GDevli)
            Assert.Equal(1, CType(form.Controls.Find("Grid1", True).Single(), FlexCell.Grid).Rows)
        End Using
    End Sub
End Class
