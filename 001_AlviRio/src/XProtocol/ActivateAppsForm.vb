' Shows the products recorded in the per-user licence store in a details list and, unless it is
' opened as the update view, lets the user type a numeric key for the selected row. The
' constructor builds the columns and the key panel. LoadProducts then reads the store, filtered to
' one product name when one is given, and tags each row with its XElement. The Activate handler
' reads that tag, opens the product's licence, submits the key and reloads the list so that the
' recorded state shows at once.
Imports System.Xml.Linq

Namespace XProtocol

    ''' <summary>
    ''' The Activate Apps window: the products in the licence store with their version and state, and
    ''' a key box whose Activate button enters the key for the selected product. The update view lists
    ''' each product with its stored version only.
    ''' </summary>
    Friend Class ActivateAppsForm
        Inherits Form

        Private ReadOnly mUpdateView As Boolean
        ''' <summary>
        ''' The product name to show on its own; Nothing lists every product in the store.
        ''' </summary>
        Private ReadOnly mApp As String
        Private ReadOnly lvProducts As New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True, .HideSelection = False, .MultiSelect = False}
        Private ReadOnly txtKey As New TextBox With {.Width = 220}
        Private ReadOnly btnActivate As New Button With {.Text = "Activate", .AutoSize = True}

        Public Sub New(ByVal updateView As Boolean, ByVal app As String)
            mUpdateView = updateView
            mApp = app
            Text = MyPasswords.AlviRio_Name & If(updateView, " - Updates", " - Activate Apps")
            ClientSize = New Size(560, 300)
            StartPosition = FormStartPosition.CenterScreen
            lvProducts.Columns.Add("Product", 200)
            lvProducts.Columns.Add("Version", 90)
            ' The update view gets only the Product and Version columns and no key panel, so
            ' btnActivate is never wired up there.
            If Not updateView Then
                lvProducts.Columns.Add("Code", 90)
                lvProducts.Columns.Add("State", 200)
                Dim keyPanel As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .AutoSize = True, .Padding = New Padding(4)}
                keyPanel.Controls.Add(New Label With {.Text = "Activation key", .AutoSize = True, .Margin = New Padding(3, 8, 3, 3)})
                keyPanel.Controls.Add(txtKey)
                keyPanel.Controls.Add(btnActivate)
                Controls.Add(keyPanel)
                AddHandler btnActivate.Click, AddressOf btnActivate_Click
            End If
            Controls.Add(lvProducts)
            ' Docking follows z-order, and the front-most control is docked last, so bringing the
            ' list to the front makes Fill take only the space left above the bottom key panel.
            lvProducts.BringToFront()
            LoadProducts()
        End Sub

        Private Sub LoadProducts()
            lvProducts.Items.Clear()
            ' LoadStore returns an empty Licenses root when the file is absent, and then no rows
            ' are added.
            For Each product As XElement In License.LoadStore().Root.Elements("Product")
                If mApp IsNot Nothing AndAlso product.@Name <> mApp Then Continue For
                Dim item As ListViewItem = lvProducts.Items.Add(product.@Name)
                ' In the update view the Code and State sub-items are still added, but with only
                ' two columns they are not displayed.
                item.SubItems.Add(product.@Version)
                item.SubItems.Add(product.@Code)
                item.SubItems.Add(StateText(product))
                ' The tag carries the store element, so the click handler reads Name and Code
                ' without a second lookup.
                item.Tag = product
            Next
            ' Selecting the first row lets Activate work without a click, as when the list is
            ' filtered to one app.
            If lvProducts.Items.Count > 0 Then lvProducts.Items(0).Selected = True
        End Sub

        ''' <summary>
        ''' Activated overrides everything. Otherwise the trial phase comes from FirstCheck and
        ''' TrialDaysLeft, and a recorded refusal is appended. For example, FirstCheck ten days ago
        ''' with TrialLimit 30 gives 30 - 10 = 20, shown as "Trial, 20 days left", or "Trial, 20
        ''' days left, key refused".
        ''' </summary>
        Private Shared Function StateText(ByVal product As XElement) As String
            If product.@State = License.ActivatedState Then Return License.ActivatedState
            Dim text As String
            ' This check must come first, because TrialDaysLeft parses FirstCheck with ParseExact,
            ' which throws on Nothing.
            If product.@FirstCheck Is Nothing Then
                text = "Trial not started"
            ElseIf License.TrialDaysLeft(product) > 0 Then
                text = String.Format("Trial, {0} days left", License.TrialDaysLeft(product))
            Else
                text = "Trial ended"
            End If
            If product.@State = License.RefusedState Then text &= ", key refused"
            Return text
        End Function

        Private Sub btnActivate_Click(ByVal sender As Object, ByVal e As EventArgs)
            If lvProducts.SelectedItems.Count = 0 Then
                MessageBox.Show(Me, "Select a product first.", MyPasswords.AlviRio_Name)
                Exit Sub
            End If
            Dim key As Long
            ' TryParse rejects empty, non-numeric and out-of-range text, so only a 64-bit integer
            ' reaches the licence.
            If Not Long.TryParse(txtKey.Text.Trim(), key) Then
                MessageBox.Show(Me, "The activation key is a number.", MyPasswords.AlviRio_Name)
                Exit Sub
            End If
            Dim product As XElement = CType(lvProducts.SelectedItems(0).Tag, XElement)
            ' No AppPath is given, so NewLicense leaves the stored version and trial settings of
            ' an existing product untouched.
            Dim this_license As License = License.NewLicense(New LicenseOptions With {.ProductName = product.@Name, .iCode = product.@Code, .ProductVersion = New Version}, MyPasswords.const_Password)
            ' EnterActivationKey records Refused on the product unless it is already Activated,
            ' and returns False, so the refusal message is shown.
            If this_license.EnterActivationKey("", key) Then
                MessageBox.Show(Me, product.@Name & " is activated.", MyPasswords.AlviRio_Name)
            Else
                MessageBox.Show(Me, "The activation key was refused.", MyPasswords.AlviRio_Name)
            End If
            ' Reloading makes the State column show the newly recorded state.
            LoadProducts()
        End Sub

    End Class

End Namespace
