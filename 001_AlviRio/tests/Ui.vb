' Runs code on its own STA thread with a 50 ms WinForms timer that inspects the open forms.
' Message boxes have their text read by reflection and are closed with OK. Each Activate Apps
' window is flattened to its title and rows, then closed. A popup alert's label is clicked once
' when ClickAlert is set. Messages and Windows are cleared at the start of each Run, and the
' helpers read and change the per-user licence store directly, so runs must not overlap.
Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs test code on an STA thread. Message boxes are answered and recorded; each Activate Apps
''' window is recorded with its products, then closed; a desktop alert is clicked when asked.
''' </summary>
Public Module Ui

    Public ReadOnly Messages As New List(Of String)
    Public ReadOnly Windows As New List(Of String)
    Public ClickAlert As Boolean

    Public Sub Run(ByVal action As Action)
        ' An exception from the action is caught on the UI thread and rethrown after Join with its
        ' original stack trace.
        Dim failure As Exception = Nothing
        Messages.Clear()
        Windows.Clear()
        Dim thread As New Thread(
            Sub()
                ' A WinForms timer ticks only while the thread pumps messages, which modal dialogs
                ' do, so Watch runs inside each modal loop.
                Dim watcher As New System.Windows.Forms.Timer With {.Interval = 50}
                AddHandler watcher.Tick, AddressOf Watch
                watcher.Start()
                Try
                    action()
                Catch ex As Exception
                    failure = ex
                Finally
                    watcher.Dispose()
                    ' ToList copies OpenForms first, because disposing a form changes that
                    ' collection; no window outlives the run.
                    For Each form As Form In Application.OpenForms.Cast(Of Form)().ToList()
                        form.Dispose()
                    Next
                End Try
            End Sub)
        ' WinForms and modal dialogs need a single-threaded apartment.
        thread.SetApartmentState(ApartmentState.STA)
        thread.Start()
        ' The 60-second limit turns a window left open into a failure instead of a hung run.
        Assert.True(thread.Join(TimeSpan.FromSeconds(60)), "The UI thread did not finish.")
        If failure IsNot Nothing Then ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    Private Sub Watch(ByVal sender As Object, ByVal e As EventArgs)
        ' Only visible forms are handled, and a snapshot is taken because closing forms changes
        ' OpenForms.
        For Each form As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible).ToList()
            Select Case form.GetType().Name
                Case "MessageBoxForm"
                    ' The text is read from a non-public field by its name; setting DialogResult
                    ' closes the modal box with OK.
                    Messages.Add(CStr(form.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(form)))
                    form.DialogResult = DialogResult.OK
                Case "ActivateAppsForm"
                    Dim list As ListView = form.Controls.OfType(Of ListView)().Single()
                    ' Each row becomes its sub-item texts joined by "/", and rows are joined by ";
                    ' ", giving for example "AlviRio - Activate Apps: Name/1.0/V2/Trial not
                    ' started".
                    Dim products = list.Items.Cast(Of ListViewItem)().Select(Function(i) String.Join("/", i.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text)))
                    Windows.Add(form.Text & ": " & String.Join("; ", products))
                    form.Close()
                Case "PopupWindow"
                    If ClickAlert Then
                        ' The flag is cleared first, so the alert is clicked only once even if it
                        ' is still visible on the next tick.
                        ClickAlert = False
                        Dim label As Control = form.Controls.OfType(Of Label)().Single()
                        ' OnClick is protected, so reflection is used to raise the label's Click
                        ' event as a real click would.
                        GetType(Control).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(label, New Object() {EventArgs.Empty})
                    End If
            End Select
        Next
    End Sub

    ''' <summary>The licence store's entry for a product, Nothing when there is none.</summary>
    Public Function Product(ByVal name As String) As XElement
        Return License.LoadStore().Root.Elements("Product").FirstOrDefault(Function(p) p.@Name = name)
    End Function

    Public Function Setting(ByVal name As String) As String
        Return License.LoadStore().Root.Elements("Setting").Where(Function(s) s.@Name = name).Select(Function(s) s.Value).FirstOrDefault()
    End Function

    ''' <summary>Changes a product's entry in the licence store, as its earlier runs or the licence service left it.</summary>
    Public Sub SetProduct(ByVal name As String, ByVal attribute As String, ByVal value As String)
        Dim store As XDocument = License.LoadStore()
        ' First throws when no product has that name, so a wrong name fails at once.
        store.Root.Elements("Product").First(Function(p) p.@Name = name).SetAttributeValue(attribute, value)
        store.Save(License.StorePath)
    End Sub

    ''' <summary>Opens a product's licence as an application of it does, with its path and version.</summary>
    Public Function AddProduct(ByVal name As String, ByVal code As String, ByVal version As Version) As License
        Return License.NewLicense(New LicenseOptions With {.ProductName = name, .iCode = code, .AppPath = "/opt", .ProductVersion = version}, MyPasswords.const_Password)
    End Function

    Public Function UniqueName(ByVal prefix As String) As String
        ' Eight hex digits of a new GUID keep names distinct among tests that share one store.
        Return prefix & " " & Guid.NewGuid().ToString("N").Substring(0, 8)
    End Function

End Module
