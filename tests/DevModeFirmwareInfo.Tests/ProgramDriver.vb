Imports System.Configuration
Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports MySqlConnector

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the program through its own Sub Main and runs a test on its main window. The dialogs the
''' program opens are answered from a timer: a file dialog with the next of FilesToPick (Cancel
''' when none is left), a message box with the button named ConfirmButton, else its first button.
''' Every message shown is kept in Messages.
''' </summary>
Public Class ProgramDriver
    Implements IDisposable

    ''' <summary>
    ''' The folder that services.sh serves as the FTP root.
    ''' </summary>
    Public Const FtpRoot As String = "/var/tmp/devmode-ftp"

    Public ReadOnly FilesToPick As New Queue(Of String)
    Public ReadOnly Messages As New List(Of String)
    Public ConfirmButton As String = "Yes"
    Public Window As Form1
    ''' <summary>
    ''' Part of every name this test makes, so it can run again against the same servers.
    ''' </summary>
    Public ReadOnly Number As String = DateTime.Now.Ticks.ToString()

    Public Sub Run(test As Action)
        Dim failure As ExceptionDispatchInfo = Nothing
        Dim dialogTimer As New Timer With {.Interval = 50}
        AddHandler dialogTimer.Tick, AddressOf AnswerDialogs
        Dim startTimer As New Timer With {.Interval = 50}
        AddHandler startTimer.Tick,
            Sub()
                startTimer.Stop()
                Window = Application.OpenForms.OfType(Of Form1)().Single()
                dialogTimer.Start()
                Try
                    test()
                Catch ex As Exception
                    failure = ExceptionDispatchInfo.Capture(ex)
                End Try
                dialogTimer.Stop()
                Window.Close()
            End Sub
        startTimer.Start()
        Program.Main()
        failure?.Throw()
    End Sub

    Private Sub AnswerDialogs(sender As Object, e As EventArgs)
        For Each dialog In Application.OpenForms.OfType(Of Form)().Where(Function(f) f IsNot Window AndAlso f.Visible).ToList()
            Dim buttons = dialog.Controls.OfType(Of Button)().ToList()
            Dim messageText = dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            If messageText IsNot Nothing Then
                Messages.Add(CStr(messageText.GetValue(dialog)))
                Dim answer = If(buttons.FirstOrDefault(Function(b) b.Text = ConfirmButton), buttons.First())
                answer.PerformClick()
            ElseIf FilesToPick.Count > 0 Then
                dialog.Controls.OfType(Of ComboBox)().First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = FilesToPick.Dequeue()
                CType(dialog.AcceptButton, Button).PerformClick()
            Else
                buttons.First(Function(b) b.Text = "Cancel").PerformClick()
            End If
        Next
    End Sub

    Public Function Control(Of T)(name As String) As T
        Return CType(CObj(Window.Controls.Find(name, True).Single()), T)
    End Function

    Public Sub Click(buttonName As String)
        Control(Of Button)(buttonName).PerformClick()
    End Sub

    Public ReadOnly Property Grid As FlexCell.Grid
        Get
            Return Control(Of FlexCell.Grid)("Grid1")
        End Get
    End Property

    Public Function ToolStripItem(name As String) As ToolStripItem
        Return Control(Of ToolStrip)("ToolStrip1").Items(name)
    End Function

    ''' <summary>
    ''' Fills 上传用户 and 上传备注 and presses 上传文件.
    ''' </summary>
    Public Sub Upload(user As String, remark As String)
        Control(Of TextBox)("TextBox1").Text = user
        Control(Of TextBox)("TextBox2").Text = remark
        ToolStripItem("ToolStripButton1").PerformClick()
    End Sub

    ''' <summary>
    ''' Runs SQL with the values as @p0, @p1, … on the database that the settings name.
    ''' </summary>
    Public Shared Function Query(sql As String, ParamArray values() As Object) As DataTable
        Using connection As New MySqlConnection(ConfigurationManager.AppSettings("DbConnString"))
            connection.Open()
            Using command As New MySqlCommand(sql, connection)
                For i = 0 To values.Length - 1
                    command.Parameters.AddWithValue($"@p{i}", values(i))
                Next
                Dim table As New DataTable()
                table.Load(command.ExecuteReader())
                Return table
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Records one known host, firmware and device, so that a pick has rows to pair with.
    ''' </summary>
    Public Sub SeedCombination()
        Query("INSERT INTO tbl_devmode_firmware_info (UserName, UpTime, FirmwareEnable, HostVersion, HostName, FirmwareVersion, FirmwareName, DevName, DevVersion) VALUES ('seed', NOW(3), 1, '1', @p0, '0', @p1, @p2, '1')",
              $"seed_host_{Number}.xml", $"C1F_A_L4_00_{Number}_M.HEX", $"seed_dev_{Number}.xml")
    End Sub

    ''' <summary>
    ''' Writes a file in a new folder of its own and returns its path.
    ''' </summary>
    Public Function WriteFile(name As String, content As String) As String
        Dim folder = Path.Combine(Path.GetTempPath(), "devmode-tests", Number)
        Directory.CreateDirectory(folder)
        Dim filePath = Path.Combine(folder, name)
        File.WriteAllText(filePath, content)
        Return filePath
    End Function

    Public Shared Function ModelXml(field As String, value As String) As String
        Return $"<?xml version=""1.0""?><Model><{field}>{value}</{field}><DEV_DATA_MODEL_VER>7</DEV_DATA_MODEL_VER></Model>"
    End Function

    ''' <summary>
    ''' Drops the compatibility rows whose names carry this test's number, so the name lists stay short.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Query("DELETE FROM tbl_devmode_firmware_info WHERE CONCAT_WS('|', HostName, FirmwareName, DevName) LIKE @p0", $"%{Number}%")
    End Sub
End Class
