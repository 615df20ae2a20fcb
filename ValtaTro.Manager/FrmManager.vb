' A Windows Forms tray window that controls a Windows service through ServiceManager and edits the
' printer configurations kept in Service.Properties. The grid is bound to properties.Printers.
' Adding or deleting a printer changes that list and saves it, and LoadPrinters then reloads the
' settings and rebinds the grid. Each start, stop, install or uninstall command is followed by
' SetServiceStatus, which reads the service state again to decide which commands are enabled.
' Closing the window only hides it to the tray icon, unless the exit command set AllowClose first.
Imports System.ServiceProcess
Imports System.Net
Imports ValtaTro.Service

Public Class FrmManager

    ''' <summary>
    ''' Read by FormClosing: while False, a close request hides the form instead of closing it, and
    ''' only ToolExit_Click sets it to True.
    ''' </summary>
    Private AllowClose As Boolean = False
    ''' <summary>
    ''' The settings object last loaded from storage. LoadPrinters and the settings dialog replace
    ''' it, and the add and delete methods change whichever copy is current.
    ''' </summary>
    Private properties As Service.Properties

    Private Sub FrmManager_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        SetServiceStatus()
        SetColumns()
        LoadPrinters()

        ' These are process-wide ServicePointManager defaults, so they apply to every later web
        ' request this process makes and require TLS 1.2.
        ServicePointManager.Expect100Continue = True
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
    End Sub

    Private Sub FrmManager_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Cancelling keeps the form alive, so ToolOpen_Click can show it again from the tray.
        If Not AllowClose Then
            e.Cancel = True
            Me.Hide()
            NotifyIcon.Visible = True
        End If
    End Sub

    Private Sub MenuAbout_Click(sender As Object, e As EventArgs) Handles MenuAbout.Click
        Dim f As New FrmAbout
        f.ShowDialog()
    End Sub

    Private Sub SetServiceStatus()
        ' All four start/stop controls are disabled first so that only the branch matching the
        ' current state enables one. In any other state, such as StartPending, both stay disabled
        ' and the label keeps its previous text.
        MenuItemStart.Enabled = False
        MenuItemStop.Enabled = False
        ToolStart.Enabled = False
        ToolStop.Enabled = False

        Dim service = ServiceManager.GetService()
        ' Nothing means no service is installed, so only Install is offered.
        If service Is Nothing Then
            LabelServiceStatus.Text = "No service"
            NotifyIcon.Text = "No service"
            MenuInstall.Enabled = True
            MenuUninstall.Enabled = False
        Else
            MenuInstall.Enabled = False
            MenuUninstall.Enabled = True

            If service.Status = ServiceControllerStatus.Running Then
                LabelServiceStatus.Text = "Running"
                NotifyIcon.Text = "Running"

                MenuItemStop.Enabled = True
                ToolStop.Enabled = True
            ElseIf service.Status = ServiceControllerStatus.Stopped Then
                LabelServiceStatus.Text = "Stopped"
                NotifyIcon.Text = "Stopped"

                MenuItemStart.Enabled = True
                ToolStart.Enabled = True
            End If
        End If
    End Sub

    Private Sub SetColumns()
        ' With auto-generation off, only the five columns below appear, each bound to a Config
        ' property through DataPropertyName.
        Grid.AutoGenerateColumns = False

        Dim Id As New DataGridViewTextBoxColumn()
        Id.Name = "id"
        Id.HeaderText = "ID"
        Id.DataPropertyName = "Id"
        ' This hidden column holds the key that Grid_CellContentClick reads to delete a row.
        Id.Visible = False

        Dim printer As New DataGridViewTextBoxColumn()
        printer.Name = "printer"
        printer.HeaderText = "Printer"
        printer.DataPropertyName = "Printer"
        printer.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

        Dim channel As New DataGridViewTextBoxColumn()
        channel.Name = "channel"
        channel.HeaderText = "Channel"
        channel.DataPropertyName = "ChannelName"
        channel.MinimumWidth = 150

        Dim collection As New DataGridViewTextBoxColumn()
        collection.Name = "collection"
        collection.HeaderText = "Collection"
        collection.DataPropertyName = "CollectionName"
        collection.MinimumWidth = 150

        Dim action As New DataGridViewButtonColumn()
        action.Name = "action"
        action.HeaderText = "Action"
        action.Text = "Delete"
        action.UseColumnTextForButtonValue = True
        action.Width = 80

        Grid.Columns.Add(Id)
        Grid.Columns.Add(printer)
        Grid.Columns.Add(channel)
        Grid.Columns.Add(collection)
        Grid.Columns.Add(action)
    End Sub

    Private Sub MenuOption_Click(sender As Object, e As EventArgs) Handles MenuOption.Click
        Dim f As New FrmSettings
        If f.ShowDialog() = DialogResult.OK Then
            ' Reloading here lets later actions, such as the ApiKey check in BtnAddPrinter_Click,
            ' see the saved settings.
            properties = Service.Properties.Load()
        End If
    End Sub

    Private Sub MenuStart_Click(sender As Object, e As EventArgs) Handles MenuItemStart.Click, ToolStart.Click
        ServiceManager.StartService()
        SetServiceStatus()
    End Sub

    Private Sub MenuStop_Click(sender As Object, e As EventArgs) Handles MenuItemStop.Click, ToolStop.Click
        ServiceManager.StopService()
        SetServiceStatus()
    End Sub

    Private Sub MenuInstall_Click(sender As Object, e As EventArgs) Handles MenuInstall.Click
        ServiceManager.InstallService()
        SetServiceStatus()
    End Sub

    Private Sub MenuUninstall_Click(sender As Object, e As EventArgs) Handles MenuUninstall.Click
        ServiceManager.UninstallService()
        SetServiceStatus()
    End Sub

    Private Sub ToolOpen_Click(sender As Object, e As EventArgs) Handles ToolOpen.Click
        NotifyIcon.Visible = False
        Me.Show()
    End Sub

    Private Sub MenuClose_Click(sender As Object, e As EventArgs) Handles MenuClose.Click
        Me.Close()
    End Sub

    Private Sub ToolExit_Click(sender As Object, e As EventArgs) Handles ToolExit.Click
        AllowClose = True
        Me.Close()
    End Sub

    Private Sub BtnAddPrinter_Click(sender As Object, e As EventArgs) Handles BtnAddPrinter.Click
        ' A printer can only be added once the loaded settings have an API key.
        If String.IsNullOrEmpty(properties.ApiKey) Then
            MessageBox.Show("API Key-г тохируулна уу", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            Dim f As New FrmPrinter
            If f.ShowDialog() = DialogResult.OK Then
                ' Channel and Collection are key/value pairs: each Key is stored as the id and
                ' each Value as the display name.
                AddPrinter(f.Printer, f.Type, f.Channel.Key, f.Channel.Value, f.Collection.Key, f.Collection.Value, f.Multiple, f.PaperSize, f.WithPrice, f.WithSound, f.PrinterWidth, f.FontSize)
                LoadPrinters()
            End If
        End If
    End Sub

    Private Sub LoadPrinters()
        properties = Service.Properties.Load()

        ' Rebinding the reloaded list is how the grid shows each change.
        Grid.DataSource = properties.Printers
        Grid.Refresh()
    End Sub

    Private Sub AddPrinter(Printer As String, Type As PrinterType, ChannelId As String, ChannelName As String, CollectionId As String, CollectionName As String, Multiple As Boolean, PaperSize As String, WithPrice As Boolean, WithSound As Boolean, PrinterWidth As Integer, FontSize As FontSize)
        ' A new GUID string gives each entry the Id that DeletePrinter matches on, and new entries
        ' always start Active.
        Dim c As New Config With {
            .Id = Guid.NewGuid.ToString(),
            .Printer = Printer,
            .Type = Type,
            .ChannelId = ChannelId,
            .ChannelName = ChannelName,
            .CollectionId = CollectionId,
            .CollectionName = CollectionName,
            .Multiple = Multiple,
            .PaperSize = PaperSize,
            .WithPrice = WithPrice,
            .WithSound = WithSound,
            .PrinterWidth = PrinterWidth,
            .FontSize = FontSize,
            .Active = True
        }

        properties.Printers.Add(c)
        properties.Save()
    End Sub

    Private Function DeletePrinter(id As String) As List(Of Config)
        ' With no settings or no printers, nothing is saved and an empty list is returned.
        If properties Is Nothing OrElse properties.Printers Is Nothing OrElse properties.Printers.Count = 0 Then
            Return New List(Of Config)
        Else
            ' The loop walks backwards so RemoveAt never shifts an item not yet visited. For
            ' example, with 3 entries, removing index 1 leaves index 0 still valid for the next
            ' step. Every entry with a matching Id is removed, including duplicates.
            For i As Integer = properties.Printers.Count - 1 To 0 Step -1
                If properties.Printers(i).Id.Equals(id) Then
                    properties.Printers.RemoveAt(i)
                End If
            Next

            properties.Save()
            Return properties.Printers
        End If
    End Function

    Private Sub Grid_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles Grid.CellContentClick
        ' A RowIndex of -1 is the header row, and only clicks in the Delete button column act.
        If e.RowIndex >= 0 AndAlso e.ColumnIndex = Grid.Columns("action").Index Then
            Dim id As String = CStr(Grid.Rows(e.RowIndex).Cells("id").Value)
            DeletePrinter(id)
            LoadPrinters()
        End If
    End Sub

    Private Sub MenuService_Click(sender As Object, e As EventArgs) Handles MenuService.Click

    End Sub

End Class
