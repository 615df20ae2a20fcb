' A modal dialog for setting up one print target. On load it fills lists of installed printers,
' printer types, product categories and sales channels, and the caller reads the user's choices
' through the read-only properties after the dialog returns OK. Categories and channels come from
' a GraphQL API: each fetch first trades the configured API key for a device token, then sends its
' query with that token in the Authorization header. Choosing a printer or type refills the
' paper-size list from that printer's driver, and type, width and font changes decide which option
' lists show and whether price printing is allowed.
Imports System.Drawing.Printing
Imports GraphQL.Client.Http
Imports GraphQL.Client.Serializer.Newtonsoft
Imports ValtaTro.Service

Public Class FrmPrinter
    ' HTTP Headers constants
    Private Const AUTHORIZATION As String = "Authorization"

    ''' <summary>
    ''' Принтерийн нэр
    ''' </summary>
    ''' <returns>Принтерийг нэрийг буцаана</returns>
    Public ReadOnly Property Printer As String
        Get
            ' Calling ToString on a missing selection throws, so this must only be read once a
            ' printer is chosen, which BtnOk_Click and SetPaperSizes both check first.
            Return PrinterList.SelectedItem.ToString()
        End Get
    End Property

    ''' <summary>
    ''' Принтерийн төрөл
    ''' </summary>
    ''' <returns>Принтерийн төрөл</returns>
    Public ReadOnly Property Type As PrinterType
        Get
            ' The list is bound to the enum values in SetPrinterTypes, so the selected item is a
            ' boxed PrinterType that DirectCast unboxes.
            Return DirectCast(PrinterTypes.SelectedItem, PrinterType)
        End Get
    End Property

    ''' <summary>
    ''' Бүтээгдэхүүний ангилал
    ''' </summary>
    ''' <returns>Бүтээгдэхүүний төрөл</returns>
    Public ReadOnly Property Collection As KeyValuePair(Of String, String)
        Get
            ' CollectionList is bound through a BindingSource over a Dictionary, so each item is a
            ' KeyValuePair whose Key is the category Id and whose Value is its Name.
            Return DirectCast(CollectionList.SelectedItem, KeyValuePair(Of String, String))
        End Get
    End Property

    ''' <summary>
    ''' Борлуулалтын суваг
    ''' </summary>
    ''' <returns>Борлуулалтын суваг</returns>
    Public ReadOnly Property Channel As KeyValuePair(Of String, String)
        Get
            ' Same shape as Collection. Key "*" is the all-channels entry added in SetChannels.
            Return DirectCast(ChannelList.SelectedItem, KeyValuePair(Of String, String))
        End Get
    End Property

    ''' <summary>
    ''' Үнэ харуулах
    ''' </summary>
    ''' <returns>Үнэ харуулах эсэх</returns>
    Public ReadOnly Property WithPrice As Boolean
        Get
            Return PriceCheckBox.Checked
        End Get
    End Property

    ''' <summary>
    ''' Дуут дохио
    ''' </summary>
    ''' <returns>Дуут дохио өгөх эсэх</returns>
    Public ReadOnly Property WithSound As Boolean
        Get
            Return SoundCheckBox.Checked
        End Get
    End Property

    ''' <summary>
    ''' Тусад нь хэвлэх
    ''' </summary>
    ''' <returns>Тусад нь хэвлэх эсэх</returns>
    Public ReadOnly Property Multiple As Boolean
        Get
            Return MultipleCheckbox.Checked
        End Get
    End Property

    ''' <summary>
    ''' Хэвлэх хуудасн хэмжээ
    ''' </summary>
    ''' <returns>Принтерийн хэвлэх хуудасны хэмжээ</returns>
    Public ReadOnly Property PaperSize As String
        Get
            ' Gives an empty string when no size is chosen. This is the usual result for types
            ' other than Offline and Provisional, because their list stays empty.
            Return If(PaperSizeList.SelectedIndex = -1, String.Empty, PaperSizeList.SelectedItem.ToString())
        End Get
    End Property

    ''' <summary>
    ''' Принтерийн өргөн
    ''' </summary>
    ''' <returns>Принтерийн өргөн (мм)</returns>
    Public ReadOnly Property PrinterWidth As Integer
        Get
            ' Index 0 is "58mm" as added in SetPrinterWidths. Any other index, including -1, gives
            ' 80.
            Return If(PrinterWidthList.SelectedIndex = 0, 58, 80)
        End Get
    End Property

    ''' <summary>
    ''' Хэвлэх үсгийн хэмжээ
    ''' </summary>
    Public ReadOnly Property FontSize As FontSize
        Get
            ' Index 0 maps to Normal. Any other index, including no selection, maps to Large.
            Return If(FontSizeList.SelectedIndex = 0, FontSize.Normal, FontSize.Large)
        End Get
    End Property

    ''' <summary>
    ''' SetCollections and SetChannels are Async Sub, so they return at their first Await and fill
    ''' their lists after this handler ends. Binding the printer types raises
    ''' PrinterTypes_SelectedIndexChanged before the width and font lists are filled, and setting
    ''' their indexes later runs the price check again.
    ''' </summary>
    Private Sub FrmPrinter_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        SetPrinters()
        SetPrinterTypes()
        SetCollections()
        SetChannels()
        SetPrinterWidths()
        SetFontSizes()
    End Sub

    Private Sub SetPrinters()
        ' No printer is preselected. Picking one raises PrinterList_SelectedIndexChanged, which
        ' loads paper sizes.
        For Each printerName As String In Printing.PrinterSettings.InstalledPrinters
            PrinterList.Items.Add(printerName)
        Next
    End Sub

    Private Sub SetPrinterTypes()
        ' Binding the enum array makes SelectedValue the PrinterType itself, which the handlers
        ' read with CType.
        PrinterTypes.DataSource = [Enum].GetValues(GetType(PrinterType))
        PrinterTypes.SelectedIndex = 0
    End Sub

    ' Принтер өргөн сонголтын функц
    Private Sub SetPrinterWidths()
        PrinterWidthList.Items.Clear()
        PrinterWidthList.Items.Add("58mm")
        PrinterWidthList.Items.Add("80mm")
        ' Setting the index raises PrinterWidthList_SelectedIndexChanged, which re-evaluates the
        ' price checkbox.
        PrinterWidthList.SelectedIndex = 1 ' Default 80mm
    End Sub

    ' Үсгийн хэмжээ сонголтын функц  
    Private Sub SetFontSizes()
        FontSizeList.Items.Clear()
        FontSizeList.Items.Add("Normal")
        FontSizeList.Items.Add("Large")
        FontSizeList.SelectedIndex = 0 ' Default Normal
    End Sub

    ''' <summary>
    ''' Price printing is blocked only for the Kitchen type with width index 0 and font index 1.
    ''' Every other combination enables the checkbox again but does not re-tick it, so a tick
    ''' cleared here stays cleared.
    ''' </summary>
    Private Sub UpdatePriceCheckboxAvailability()
        ' While no type is selected, for example during binding, no restriction applies.
        If PrinterTypes.SelectedIndex = -1 Then
            PriceCheckBox.Enabled = True
            Return
        End If

        Dim selectedPrinterType As PrinterType = CType(PrinterTypes.SelectedValue, PrinterType)

        ' Only apply restrictions to Kitchen printer type
        If selectedPrinterType <> PrinterType.Kitchen Then
            PriceCheckBox.Enabled = True
            Return
        End If

        Dim is58mm As Boolean = (PrinterWidthList.SelectedIndex = 0)
        Dim isLargeFont As Boolean = (FontSizeList.SelectedIndex = 1)

        If is58mm AndAlso isLargeFont Then
            ' Үнэ хэвлэх боломжгүй
            PriceCheckBox.Enabled = False
            ' Unticking matters because WithPrice reads Checked whether or not the box is enabled.
            PriceCheckBox.Checked = False
            PriceCheckBox.Text = "Үнэ хэвлэх (58mm + Том үсэгт боломжгүй)"
        Else
            PriceCheckBox.Enabled = True
            PriceCheckBox.Text = "Үнэ хэвлэх эсэх"
        End If
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order and stop at the first missing choice with a message, leaving the
    ''' dialog open. Setting DialogResult to OK is what ends the modal dialog.
    ''' </summary>
    Private Sub BtnOk_Click(sender As Object, e As EventArgs) Handles BtnOk.Click
        If PrinterList.SelectedIndex = -1 Then
            MessageBox.Show("Принтерээ сонгоно уу",
                            "Information",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Information)
            Return
        End If

        If PrinterTypes.SelectedIndex = -1 Then
            MessageBox.Show("Принтерийн төрлийг сонгоно уу",
                            "Information",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Information)
            Return
        End If

        If CollectionList.SelectedIndex = -1 Then
            MessageBox.Show("Бүтээгдэхүүний ангиллыг сонгоно уу",
                            "Information",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Information)
            Return
        End If

        If ChannelList.SelectedIndex = -1 Then
            MessageBox.Show("Борлуулалтын сувгийг сонгоно уу",
                            "Information",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Information)
            Return
        End If

        ' A paper size is required only for Offline and Provisional, the only types for which
        ' SetPaperSizes fills the list.
        If (CType(PrinterTypes.SelectedValue, PrinterType) = PrinterType.Offline OrElse
            CType(PrinterTypes.SelectedValue, PrinterType) = PrinterType.Provisional) AndAlso
        PaperSizeList.SelectedIndex = -1 Then
            MessageBox.Show("Хэвлэх хуудасны хэмжээг сонгоно уу",
                            "Information",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Information)
            Return
        End If

        DialogResult = DialogResult.OK
    End Sub

    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles BtnCancel.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub

    Private Sub PrinterList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles PrinterList.SelectedIndexChanged
        ' OK becomes enabled once a printer, a category and a type are chosen. The channel is
        ' checked only when OK is clicked.
        BtnOk.Enabled = PrinterList.SelectedIndex > -1 AndAlso CollectionList.SelectedIndex > -1 AndAlso PrinterTypes.SelectedIndex > -1
        ' Paper sizes come from the chosen printer's driver, so they are reloaded whenever the
        ' printer changes.
        SetPaperSizes()
    End Sub

    Private Sub PrinterTypes_SelectedIndexChanged(sender As Object, e As EventArgs) Handles PrinterTypes.SelectedIndexChanged
        SetPaperSizes()

        ' Offline and Provisional show paper size, Kitchen shows width and font, and any other
        ' type shows neither. Hidden lists keep their selection, so PrinterWidth and FontSize
        ' still return values for non-Kitchen types.
        Dim selectedPrinterType As PrinterType = CType(PrinterTypes.SelectedValue, PrinterType)

        ' Separate visibility for PaperSizeList and PrinterWidthList
        Dim showPaperSize As Boolean = selectedPrinterType = PrinterType.Offline OrElse
                       selectedPrinterType = PrinterType.Provisional
        PaperSizeLabel.Visible = showPaperSize
        PaperSizeList.Visible = showPaperSize

        Dim showPrinterWidth As Boolean = selectedPrinterType = PrinterType.Kitchen
        PrinterWidthLabel.Visible = showPrinterWidth
        PrinterWidthList.Visible = showPrinterWidth

        Dim showFontSize As Boolean = selectedPrinterType = PrinterType.Kitchen
        FontSizeLabel.Visible = showFontSize
        FontSizeList.Visible = showFontSize

        ' Update price checkbox availability after printer type change
        UpdatePriceCheckboxAvailability()
    End Sub

    Private Sub CollectionList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CollectionList.SelectedIndexChanged
        BtnOk.Enabled = PrinterList.SelectedIndex > -1 AndAlso CollectionList.SelectedIndex > -1 AndAlso PrinterTypes.SelectedIndex > -1
    End Sub

    Private Sub PrinterWidthList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles PrinterWidthList.SelectedIndexChanged
        UpdatePriceCheckboxAvailability()
    End Sub

    Private Sub FontSizeList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles FontSizeList.SelectedIndexChanged
        UpdatePriceCheckboxAvailability()
    End Sub

    ''' <summary>
    ''' Clearing first drops any earlier selection, so an early Return leaves PaperSize returning an
    ''' empty string.
    ''' </summary>
    Private Sub SetPaperSizes()
        PaperSizeList.Items.Clear()

        If PrinterList.SelectedIndex = -1 OrElse PrinterTypes.SelectedIndex = -1 OrElse
        (CType(PrinterTypes.SelectedValue, PrinterType) <> PrinterType.Offline AndAlso
         CType(PrinterTypes.SelectedValue, PrinterType) <> PrinterType.Provisional) Then
            Return
        End If

        ' A new PrinterSettings with PrinterName set lists the sizes that printer reports. Only
        ' PaperName strings are kept, so the caller gets names, not dimensions.
        Dim settings As New PrinterSettings()
        settings.PrinterName = Me.Printer

        For Each size As PaperSize In settings.PaperSizes
            PaperSizeList.Items.Add(size.PaperName)
        Next
    End Sub

    ''' <summary>
    ''' Exceptions are caught here because an Async Sub gives its caller no Task to observe. A
    ''' duplicate category Id makes Dictionary.Add throw, which lands in the same Catch and leaves
    ''' the list unbound.
    ''' </summary>
    Private Async Sub SetCollections()
        Try
            Dim items As List(Of Category) = Await GetCollections()
            Dim values As New Dictionary(Of String, String)()

            For Each category As Category In items
                values.Add(category.Id, category.Name)
            Next

            ' A BindingSource over a dictionary lists KeyValuePair items. SelectedIndex -1 clears
            ' the automatic first-item selection so the user must choose.
            CollectionList.DataSource = New BindingSource(values, Nothing)
            CollectionList.SelectedIndex = -1
        Catch ex As Exception
            MessageBox.Show(ex.Message,
                            "Warning",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Async Sub SetChannels()
        Try
            Dim items As List(Of Channel) = Await GetChannels()
            Dim values As New Dictionary(Of String, String)()
            ' Added first so it heads the list. A fetched channel with Id "*" would collide,
            ' making Add throw into the Catch.
            values.Add("*", "Бүх суваг")

            For Each item As Channel In items
                values.Add(item.Id, item.Name)
            Next

            ChannelList.DataSource = New BindingSource(values, Nothing)
            ChannelList.SelectedIndex = -1
        Catch ex As Exception
            MessageBox.Show(ex.Message,
                            "Warning",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Бүтээгдхүүний ангилал татаж авах
    ''' </summary>
    ''' <returns>Task</returns>
    Private Async Function GetCollections() As Task(Of List(Of Category))
        ' Each call builds its own client and fetches a new token, so nothing is shared with
        ' GetChannels. Properties.Load supplies ApiUrl and ApiKey.
        Dim setup As Properties = Properties.Load()
        Using graphQlClient As New GraphQLHttpClient(
            setup.ApiUrl,
            New NewtonsoftJsonSerializer()
        )

            ' This first header is used only for the token mutation below.
            graphQlClient.HttpClient.DefaultRequestHeaders.Add(
                AUTHORIZATION,
                "YOUR_DEVICE_API_SECRET"
            )

            Dim tokenResponse As Object = Await graphQlClient.SendMutationAsync(Of GetDeviceToken)(
                Mutation.GetToken(setup.ApiKey)
            )
            ' tokenResponse is typed Object, so this member chain is late-bound and a missing
            ' field fails at run time, ending up in SetCollections' Catch.
            Dim accessToken As String = tokenResponse.Data.GetDeviceToken.Token

            ' Шинээр авсан токен ашиглана
            graphQlClient.HttpClient.DefaultRequestHeaders.Remove(AUTHORIZATION)
            ' The old value is removed first because Add would otherwise append a second
            ' Authorization value to the header.
            graphQlClient.HttpClient.DefaultRequestHeaders.Add(
                AUTHORIZATION,
                accessToken
            )

            Dim response As Object = Await graphQlClient.SendQueryAsync(Of Categories)(Query.GetCategories)

            ' Returning inside Using disposes the client after the result is taken.
            Return response.Data.GetCategories
        End Using
    End Function

    ''' <summary>
    ''' Борлуулалтын суваг авах
    ''' </summary>
    ''' <returns>Task</returns>
    Private Async Function GetChannels() As Task(Of List(Of Channel))
        ' Repeats GetCollections' token exchange step for step. Only the query and the result type
        ' differ.
        Dim setup As Properties = Properties.Load()
        Using graphQlClient As New GraphQLHttpClient(
            setup.ApiUrl,
            New NewtonsoftJsonSerializer()
        )

            graphQlClient.HttpClient.DefaultRequestHeaders.Add(
                AUTHORIZATION,
                "YOUR_DEVICE_API_SECRET"
            )

            Dim tokenResponse As Object = Await graphQlClient.SendMutationAsync(Of GetDeviceToken)(
                Mutation.GetToken(setup.ApiKey)
            )
            Dim accessToken As String = tokenResponse.Data.GetDeviceToken.Token

            ' Шинээр авсан токен ашиглана
            graphQlClient.HttpClient.DefaultRequestHeaders.Remove(AUTHORIZATION)
            graphQlClient.HttpClient.DefaultRequestHeaders.Add(
                AUTHORIZATION,
                accessToken
            )

            Dim response As Object = Await graphQlClient.SendQueryAsync(Of Channels)(Query.GetChannels)

            Return response.Data.GetChannels
        End Using
    End Function
End Class
