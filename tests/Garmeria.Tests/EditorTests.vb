Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Reflection

''' <summary>
''' G3-G7: the Editor tab as the program creates it. File dialogs are Mono's own forms here: the
''' tests type the file name into them and accept.
''' </summary>
<Collection("Forms")>
Public Class EditorTests

    ''' <summary>Types path into a file dialog's name box; WithDialogs then presses Open/Save.</summary>
    Private Shared Sub TypeFileName(ByVal d As Form, ByVal path As String)
        d.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = path
    End Sub

    Private Shared Sub Press(ByVal d As Form, ByVal caption As String)
        d.Controls.OfType(Of Button).First(Function(b) b.Text = caption).PerformClick()
    End Sub

    ''' <summary>Raises an event as its owner does (OnKeyDown, OnDoubleClick, OnPrintPage).</summary>
    Private Shared Sub Raise(ByVal owner As Object, ByVal method As String, ByVal e As EventArgs)
        owner.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(owner, {e})
    End Sub

    Private Shared Function TempFile(ByVal name As String, Optional ByVal text As String = "x") As String
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(dir)
        IO.File.WriteAllText(IO.Path.Combine(dir, name), text)
        Return IO.Path.Combine(dir, name)
    End Function

    Private Const Offer As String = "<html><head><title>t</title></head><body><h1>Spring Offer</h1><p>Get <b>bold</b> prices.</p><p>Second paragraph.</p></body></html>"

    ''' <summary>The heading, the paragraph with its bold word and the second paragraph.</summary>
    Private Shared Sub AssertOffer(ByVal box As RichTextBox)
        Assert.Equal({"Spring Offer", "Get bold prices.", "Second paragraph."}, box.Lines.Select(Function(l) l.Trim()).Where(Function(l) l <> "").ToArray())
        box.Select(box.Text.IndexOf("bold"), 4)
        Assert.True(box.SelectionFont.Bold)
        box.Select(box.Text.IndexOf("prices"), 6)
        Assert.False(box.SelectionFont.Bold)
    End Sub

    <Fact>
    Public Sub G3_BoldSurvivesSaveAndOpen_NewAsksBeforeDroppingChanges()
        Dim path As String = TempFile("letter.rtf")
        IO.File.Delete(path) ' a new name: the Save dialog asks nothing about overwriting
        Using f As New frmMain
            f.Show()
            f.RichTextBox1.SelectedText = "Hello bold world"
            f.RichTextBox1.Select(6, 4)
            f.btnBold.PerformClick()
            Assert.True(f.btnBold.Checked)
            WithDialogs(Sub() f.btnSave.PerformClick(), Sub(d) TypeFileName(d, path))
            Assert.False(f.IsDirty)
            f.RichTextBox1.AppendText("!")
            Assert.True(f.IsDirty)

            ' New on a changed document asks to save first; Cancel keeps the text.
            Assert.Single(WithDialogs(Sub() f.btnNew.PerformClick(), Sub(d) Press(d, "Cancel")))
            Assert.Equal("Hello bold world!", f.RichTextBox1.Text)

            ' Open: "No" drops the change, then the saved file comes back with its bold word.
            WithDialogs(Sub() f.btnOpen.PerformClick(), Sub(d) If d.Controls.OfType(Of ComboBox).Any() Then TypeFileName(d, path) Else Press(d, "No"))
            Assert.Equal("Hello bold world", f.RichTextBox1.Text.TrimEnd()) ' Mono reads the closing \par as a line end
            Assert.False(f.IsDirty)
            f.RichTextBox1.Select(6, 4)
            Assert.True(f.RichTextBox1.SelectionFont.Bold)
            f.RichTextBox1.Select(0, 5)
            Assert.False(f.RichTextBox1.SelectionFont.Bold)
        End Using
    End Sub

    ''' <summary>
    ''' No printer here, so PrintDocument.Print throws before the first page: the test raises
    ''' BeginPrint and PrintPage as PrintDocument does, page after page, on a letter page that like
    ''' Mono's printer Graphics draws in points (a 72 dpi bitmap) while its margins come in
    ''' hundredths of an inch. Ink outside the margins is text fitted past the page's edge: lost.
    ''' </summary>
    <Fact>
    Public Sub G4_PrintPageDrawsEveryLineInsideTheMarginsPageAfterPage()
        Using f As New frmMain, page As New Bitmap(612, 792)
            page.SetResolution(72, 72) ' before the Graphics: it takes the dpi it is made with
            Using g As Graphics = Graphics.FromImage(page)
                f.Show()
                f.RichTextBox1.Text = String.Join(vbLf, Enumerable.Range(1, 92).Select(Function(i) "Line " & i & " of the letter, long enough that it has to wrap somewhere near the right margin"))
                Raise(f.PrintDocument1, "OnBeginPrint", New PrintEventArgs)
                Dim pages As Integer, args As PrintPageEventArgs, margins As New Rectangle(72, 72, 468, 648)
                Do
                    g.Clear(Color.White)
                    args = New PrintPageEventArgs(g, New Rectangle(100, 100, 650, 900), New Rectangle(0, 0, 850, 1100), Nothing)
                    Raise(f.PrintDocument1, "OnPrintPage", args)
                    pages += 1
                    Dim ink = Enumerable.Range(0, 612).SelectMany(Function(x) Enumerable.Range(0, 792).Where(Function(y) page.GetPixel(x, y).R < 128).Select(Function(y) New Point(x, y))).ToList()
                    Assert.True(ink.All(AddressOf margins.Contains), "page " & pages & ": text outside the margins, at " & ink.FirstOrDefault(Function(p) Not margins.Contains(p)).ToString())
                    Assert.Contains(ink, Function(p) p.X < 120 AndAlso p.Y < 100)
                Loop While args.HasMorePages AndAlso pages < 50
                Assert.InRange(pages, 2, 49)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub G7_AttachmentsAddedAndTheSelectedOneRemovedWithDelete()
        Dim first As String = TempFile("price list.pdf"), second As String = TempFile("terms.txt")
        Using f As New frmMain
            f.Show()
            f.AddAttachment(first)
            f.AddAttachment(second)
            Assert.Equal({"price list.pdf", "terms.txt"}, f.lstAttach.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray())
            f.lstAttach.Items(0).Selected = True
            Raise(f.lstAttach, "OnKeyDown", New KeyEventArgs(Keys.Delete))
            Assert.Equal({"terms.txt"}, f.lstAttach.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray())
            Dim sent As Collection = GetType(frmMain).GetField("Attachments", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
            Assert.Equal({second}, sent.Cast(Of frmMain.Attachment).Select(Function(a) a.Path).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub G5_ImportHtmlPutsItsTextAndBoldWordInTheEditor()
        ' The template's image sits beside it: its src is the bare file name.
        Dim path As String = TempFile("offer.html", Offer.Replace("<body>", "<body><p><img src=""logo.png""></p>"))
        Using f As New frmMain
            f.Show()
            WithDialogs(Sub() f.ImportToolStripMenuItem.PerformClick(), Sub(d) If d.Controls.OfType(Of ComboBox).Any() Then TypeFileName(d, path))
            AssertOffer(f.RichTextBox1)
            ' The images' folder beside the template is found, whichever img names it.
            Dim dir As String = IO.Path.GetDirectoryName(path)
            IO.Directory.CreateDirectory(IO.Path.Combine(dir, "pics"))
            Assert.Equal(dir & "/pics", f.GetImagePath("<p><img src=""pics/a.png""><img src=""other/b.png""></p>", dir))
        End Using
    End Sub

    <Fact>
    Public Sub G5_ImportWordDocumentThroughWord()
        Dim html As String = TempFile("offer.html", Offer)
        Dim dir As String = IO.Path.GetDirectoryName(html)
        Using p As Diagnostics.Process = Diagnostics.Process.Start("soffice", "-env:UserInstallation=file://" & dir & "/profile --headless --convert-to doc:""MS Word 97"" --outdir " & dir & " " & html)
            p.WaitForExit()
        End Using
        Using f As New frmMain
            f.Show()
            WithDialogs(Sub() f.ImportToolStripMenuItem.PerformClick(), Sub(d) TypeFileName(d, IO.Path.Combine(dir, "offer.doc")))
            AssertOffer(f.RichTextBox1)
        End Using
    End Sub

    <Fact>
    Public Sub G5_EmbedImagesPointsTheImgAtItsCidAndListsTheImage()
        Using f As New frmMain
            Dim html As String = f.EmbedImages("<html><body><p>Hi <img src=""C:\pics\logo.png""></p></body></html>")
            Assert.Equal("<p>Hi <img src=""cid:logo""></p>", html)
            Assert.Equal(1, f.Images.Count)
            Dim image As frmMain.EmbeddedImage = f.Images(1)
            Assert.Equal("logo", image.ContentId)
            Assert.EndsWith("logo.png", image.Path)
        End Using
    End Sub

    <Fact>
    Public Sub G6_ChooserListsTheContactColumnsAndInsertsTheChosenField()
        Using f As New frmMain
            f.Show()
            Dim contacts As New DataTable
            contacts.Columns.Add("Name")
            contacts.Columns.Add("Email")
            contacts.Rows.Add("Ann", "ann@example.com")
            f.Contacts = contacts
            f.RichTextBox1.Text = "Dear , thanks"
            f.RichTextBox1.Select(5, 0)
            f.InsertDynamic.PerformClick()
            Dim chooser As frmFieldChooser = Application.OpenForms.OfType(Of frmFieldChooser).Single()
            Assert.Equal({"Name", "Email", "Fname"}, chooser.lstFields.Items.Cast(Of String).ToArray())
            chooser.lstFields.SelectedItem = "Email"
            Raise(chooser.lstFields, "OnDoubleClick", EventArgs.Empty)
            Assert.Equal("Dear %%Email%%, thanks", f.RichTextBox1.Text)
            Assert.True(chooser.IsDisposed)
            ' Each new chooser replaces the one before, closed or still open.
            f.InsertDynamic.PerformClick()
            f.InsertDynamic.PerformClick()
            Assert.Single(Application.OpenForms.OfType(Of frmFieldChooser))
        End Using
    End Sub

End Class
