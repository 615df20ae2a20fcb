Imports System.IO
Imports System.Reflection
Imports ValtaTro.Manager
Imports ValtaTro.Service

''' <summary>
''' The Manager's windows under Xvfb, on settings that point at the API stand-in. A dialog is
''' worked from a timer that runs inside its modal loop.
''' </summary>
Public Class ManagerTests
    Implements IDisposable

    ''' <summary>
    ''' xunit builds a new instance for each test, so each test gets its own API server process and
    ''' its own manager.
    ''' </summary>
    Private ReadOnly api As New ApiStandIn()
    ''' <summary>
    ''' The Manager looks up services in this file. Without it the status reads "No service", and
    ''' with a line for the service it reads "Stopped" (see ServiceTests).
    ''' </summary>
    Private ReadOnly serviceTable As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "services.txt")
    Private ReadOnly manager As FrmManager

    Public Sub New()
        ' The service table is removed and the settings with a key are saved before FrmManager is
        ' created.
        File.Delete(serviceTable)
        api.Settings("demo-key").Save()
        manager = New FrmManager()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Exit is clicked before Dispose because closing the form only hides it to the tray, as
        ' AboutAndTray shows.
        manager.ToolExit.PerformClick()
        manager.Dispose()
        api.Dispose()
        File.Delete(serviceTable)
    End Sub

    ''' <summary>
    ''' Acts on the first visible form that is ready, once. After 30 seconds without one it closes
    ''' the open dialogs, so that a test fails instead of waiting for ever.
    ''' </summary>
    Private Shared Sub WhenShown(ready As Func(Of Form, Boolean), act As Action(Of Form))
        ' A WinForms Timer ticks on the UI thread, and it also ticks inside a modal dialog's
        ' message loop. That lets it reach a dialog while ShowDialog or PerformClick is still
        ' blocked.
        Dim timer As New Timer With {.Interval = 100}
        Dim watch As Stopwatch = Stopwatch.StartNew()
        AddHandler timer.Tick, Sub()
                                   ' Only visible forms count. The first form that passes ready is
                                   ' acted on.
                                   Dim forms = Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible).ToList()
                                   Dim form = forms.FirstOrDefault(ready)
                                   If form IsNot Nothing Then
                                       ' The timer is stopped before act runs, so the action
                                       ' happens once even when act opens further modal loops
                                       ' where the timer would keep ticking.
                                       timer.Stop()
                                       act(form)
                                   ElseIf watch.Elapsed.TotalSeconds > 30 Then
                                       ' After 30 seconds every visible form except the manager is
                                       ' closed. The timer keeps ticking and closing until no such
                                       ' form is left.
                                       Dim dialogs = forms.Where(Function(f) Not TypeOf f Is FrmManager).ToList()
                                       If dialogs.Count = 0 Then timer.Stop()
                                       dialogs.ForEach(Sub(f) f.Close())
                                   End If
                               End Sub
        timer.Start()
    End Sub

    ''' <summary>
    ''' Clicks the button and answers the message box that it shows, giving back its text.
    ''' </summary>
    Private Shared Function MessageOf(button As Button) As String
        Dim text As String = Nothing
        ' The message box is matched by its type name, and its text is read from the non-public
        ' field msgbox_text by reflection.
        WhenShown(Function(f) f.GetType().Name = "MessageBoxForm", Sub(box)
                                                                     text = CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box))
                                                                     box.Close()
                                                                 End Sub)
        ' PerformClick does not return until the message box is closed. That is why the timer is
        ' set up first, and why text is already filled in here.
        button.PerformClick()
        Return text
    End Function

    ''' <summary>
    ''' The printer dialog is only acted on once both its channel list and its collection list have
    ''' items.
    ''' </summary>
    Private Shared Function Loaded(form As Form) As Boolean
        Dim dialog = TryCast(form, FrmPrinter)
        Return dialog IsNot Nothing AndAlso dialog.ChannelList.Items.Count > 0 AndAlso dialog.CollectionList.Items.Count > 0
    End Function

    <Fact>
    Public Sub AddPrinterAsksForAnApiKeyThatOptionSaves()
        ' With an empty key, Add Printer shows a message instead of opening the printer dialog.
        api.Settings("").Save()
        manager.Show()
        Assert.Equal("API Key-г тохируулна уу", MessageOf(manager.BtnAddPrinter))

        ' The settings dialog edits a Properties object through its PropertyGrid. Setting ApiKey
        ' on the selected object and then clicking Save writes the key to the settings file.
        WhenShown(Function(f) TypeOf f Is FrmSettings, Sub(f)
                                                            Dim settings = CType(f, FrmSettings)
                                                            CType(settings.PropertyGrid.SelectedObject, Properties).ApiKey = "demo-key"
                                                            settings.BtnSave.PerformClick()
                                                        End Sub)
        manager.MenuOption.PerformClick()
        Assert.Equal("demo-key", Properties.Load().ApiKey)
        ' Saving the key keeps the API URL that the earlier settings held.
        Assert.Equal(api.Settings("").ApiUrl, Properties.Load().ApiUrl)

        Dim opened As Boolean = False
        ' With a key saved, Add Printer opens FrmPrinter, and the test only checks that its lists
        ' loaded before cancelling.
        WhenShown(AddressOf Loaded, Sub(f)
                                        opened = True
                                        CType(f, FrmPrinter).BtnCancel.PerformClick()
                                    End Sub)
        manager.BtnAddPrinter.PerformClick()
        Assert.True(opened)
    End Sub

    <Fact>
    Public Sub AddedKitchenPrinterIsSavedAndDeleteRemovesIt()
        manager.Show()
        Dim channelMessage As String = Nothing, firstChannel As Object = Nothing, priceEnabled As Boolean = True
        WhenShown(AddressOf Loaded, Sub(f)
                                        Dim dialog = CType(f, FrmPrinter)
                                        firstChannel = dialog.ChannelList.Items(0)
                                        ' The price box is checked here. By the time OK is clicked
                                        ' after the width and font choices it is disabled, and the
                                        ' saved WithPrice is False.
                                        dialog.PriceCheckBox.Checked = True
                                        dialog.PrinterList.SelectedItem = ReceiptQueue
                                        dialog.PrinterTypes.SelectedItem = PrinterType.Kitchen
                                        dialog.CollectionList.SelectedIndex = 0
                                        ' OK with no channel chosen shows a channel message and
                                        ' leaves the dialog open, so the test fills in the channel
                                        ' and clicks OK again.
                                        channelMessage = MessageOf(dialog.BtnOk)
                                        dialog.ChannelList.SelectedIndex = 0
                                        ' Index 0 of the width list is 58 and index 1 of the font
                                        ' list is Large, as the saved tuple shows.
                                        dialog.PrinterWidthList.SelectedIndex = 0
                                        dialog.FontSizeList.SelectedIndex = 1
                                        priceEnabled = dialog.PriceCheckBox.Enabled
                                        dialog.BtnOk.PerformClick()
                                    End Sub)
        manager.BtnAddPrinter.PerformClick()

        ' The channel list starts with the "*" entry, ahead of the channels from the API.
        Assert.Equal(New KeyValuePair(Of String, String)("*", "Бүх суваг"), firstChannel)
        Assert.Equal("Борлуулалтын сувгийг сонгоно уу", channelMessage)
        Assert.False(priceEnabled)
        Dim saved As Config = Properties.Load().Printers.Single()
        Assert.Equal((ReceiptQueue, PrinterType.Kitchen, "*", "food", 58, FontSize.Large, False, True),
                     (saved.Printer, saved.Type, saved.ChannelId, saved.CollectionId, saved.PrinterWidth, saved.FontSize, saved.WithPrice, saved.Active))
        Dim row = manager.Grid.Rows.Cast(Of DataGridViewRow)().Single()
        ' The grid shows display names rather than ids. For example, collection "food" appears by
        ' the name the API gives it.
        Assert.Equal({ReceiptQueue, "Бүх суваг", "Хоол"}, {row.Cells("printer").Value, row.Cells("channel").Value, row.Cells("collection").Value})

        ' DataGridView has no public way to raise CellContentClick, so the protected
        ' OnCellContentClick is invoked by reflection on the action cell of row 0.
        GetType(DataGridView).GetMethod("OnCellContentClick", BindingFlags.NonPublic Or BindingFlags.Instance).
            Invoke(manager.Grid, {New DataGridViewCellEventArgs(manager.Grid.Columns("action").Index, 0)})
        Assert.Equal(0, manager.Grid.Rows.Count)
        Assert.Empty(Properties.Load().Printers)
    End Sub

    <Fact>
    Public Sub OfflinePrinterTakesAPaperSizeOfThePrinter()
        manager.Show()
        Dim paperMessage As String = Nothing, paperSizes As New List(Of String)
        WhenShown(AddressOf Loaded, Sub(f)
                                        Dim dialog = CType(f, FrmPrinter)
                                        ' Offline is chosen while the normal queue is selected,
                                        ' and then the queue is switched to the label queue. The
                                        ' paper list must then hold the label queue's sizes, such
                                        ' as Large Address, and not US Letter.
                                        dialog.PrinterList.SelectedItem = NormalQueue
                                        dialog.PrinterTypes.SelectedItem = PrinterType.Offline
                                        dialog.PrinterList.SelectedItem = LabelQueue
                                        ' Index 1 is "drink" in the collection list and "ch1" in
                                        ' the channel list, as the saved values show.
                                        dialog.CollectionList.SelectedIndex = 1
                                        dialog.ChannelList.SelectedIndex = 1
                                        paperSizes.AddRange(dialog.PaperSizeList.Items.Cast(Of String)())
                                        ' OK without a paper size gives the paper message. A size
                                        ' is then chosen and OK is clicked again.
                                        paperMessage = MessageOf(dialog.BtnOk)
                                        dialog.PaperSizeList.SelectedIndex = 1
                                        dialog.BtnOk.PerformClick()
                                    End Sub)
        manager.BtnAddPrinter.PerformClick()

        Assert.Contains("Large Address", paperSizes)
        Assert.DoesNotContain("US Letter", paperSizes)
        Assert.Equal("Хэвлэх хуудасны хэмжээг сонгоно уу", paperMessage)
        Dim saved As Config = Properties.Load().Printers.Single()
        ' paperSizes(1) is the entry that SelectedIndex = 1 picked, so the saved size is whatever
        ' the printer lists second.
        Assert.Equal((PrinterType.Offline, paperSizes(1), "ch1", "drink"), (saved.Type, saved.PaperSize, saved.ChannelId, saved.CollectionId))
    End Sub

    <Fact>
    Public Sub ServiceMenuStartsAndStopsTheService()
        manager.Show()
        Assert.Equal("No service", manager.LabelServiceStatus.Text)
        ' Close only hides the first manager. A second manager is built after the table is
        ' written, and it reports the service.
        manager.Close()

        ' One name=path line registers the service executable under the name the Manager looks up.
        File.WriteAllText(serviceTable, $"ValtaTroAgentSvc={Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ValtaTro.Service.exe")}")
        Using second As New FrmManager()
            second.Show()
            Assert.Equal("Stopped", second.LabelServiceStatus.Text)
            ' The status is asserted right after each click, so starting and stopping must finish
            ' before PerformClick returns.
            second.MenuItemStart.PerformClick()
            Assert.Equal("Running", second.LabelServiceStatus.Text)
            Assert.True(second.ToolStop.Enabled)
            second.ToolStop.PerformClick()
            Assert.Equal("Stopped", second.LabelServiceStatus.Text)
            second.ToolExit.PerformClick()
        End Using
    End Sub

    <Fact>
    Public Sub AboutAndTray()
        manager.Show()
        ' about stays Nothing if the About box never shows, and then the assert fails.
        Dim about As (String, String, Boolean) = Nothing
        WhenShown(Function(f) TypeOf f Is FrmAbout, Sub(f)
                                                         Dim box = CType(f, FrmAbout)
                                                         about = (box.LabelProductName.Text, box.LabelCompanyName.Text, box.LogoPictureBox.Image IsNot Nothing)
                                                         box.OKButton.PerformClick()
                                                     End Sub)
        manager.MenuAbout.PerformClick()
        Assert.Equal(("ValtaTro Manager", "ValtaTro", True), about)

        ' Closing hides the manager and keeps the tray icon. Open from the tray shows it again,
        ' and only Exit disposes it.
        manager.Close()
        Assert.False(manager.Visible)
        Assert.True(manager.NotifyIcon.Visible)
        manager.ToolOpen.PerformClick()
        Assert.True(manager.Visible)
        manager.ToolExit.PerformClick()
        Assert.True(manager.IsDisposed)
    End Sub
End Class
