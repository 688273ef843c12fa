Imports REFluidPDFLib

''' <summary>
''' this object models a relfuid pdf document, contains one or more pages
''' see pdfpage
''' </summary>
Public Class PDFBuilder
    ''' <summary>
    ''' Pages are kept in document order; index 0 is the first page.
    ''' </summary>
    Private m_Pages As New ArrayList
    Private m_EncryptKey As String = ""
    Private m_RegistrationKey As String = ""
    Private m_imageDpi As Int16 = 72
    Public m_regSite As String = "www.pdf-registration.example" 'use this as the website, it could change
    Public m_prog As String = ""
    Private m_embedFonts As Boolean = False
    ''' <summary>
    ''' specify that the fonts should be embeded for all text layers on all pages
    ''' if this is true than edit should not be allowed because the original font may not be available
    ''' </summary>
    Public Sub setEmbedFonts(ByVal val As Boolean)
        ' Only pages present now are updated. Save also reads the flag for the whole file.
        For Each page As PDFPage In Me.m_Pages
            page.setEmbedFont(val)
        Next
        Me.m_embedFonts = val
    End Sub
    ''' <summary>
    ''' return true if the existing layers and new layers should use embeded fonts
    ''' </summary>
    Public Function getEmbedFonts() As Boolean
        Return Me.m_embedFonts
    End Function
    ''' <summary>
    ''' add a new page to the document and return it
    ''' </summary>
    Public Function AddPage(ByVal PaperWidth As Int16, ByVal PaperHeight As Int16, ByVal dpi As Single) As PDFPage 'return new page and append to end

        Dim oPage As New PDFPage(PaperWidth, PaperHeight, dpi)
        Me.m_Pages.Add(oPage)
        Return oPage
    End Function
    ''' <summary>
    ''' return the number of pages in the doc
    ''' </summary>
    Public Function getPageCount() As Int16 'return the number of pages 
        ' Above 32767 pages the Int16 conversion overflows.
        Return CShort(Me.m_Pages.Count)
    End Function

    ''' <summary>
    ''' retrieve a page in the pdf document by index
    ''' </summary>
    Public Function GetPage(ByVal index As Int16) As PDFPage 'return page at specified index
        ' Zero-based; an index outside the list throws ArgumentOutOfRangeException.
        Return CType(Me.m_Pages.Item(index), PDFPage)
    End Function

    ''' <summary>
    ''' get the index of the specified page
    ''' </summary>
    Public Function GetPageNumber(ByRef page As PDFPage) As Int16
        ' One-based; a page not in this document gives 0.
        Return CShort(Me.m_Pages.IndexOf(page) + 1)
    End Function
    ''' <summary>
    ''' move the page up the stack (towards the top of the document) or down towards the end of the doc
    ''' </summary>
    Public Sub MovePage(ByVal index As Int16, ByVal moveup As Boolean) 'move page up or down the arraylist
        ' The page is read first, so an index outside the list throws. moveup shifts the page
        ' to index + 1, later in the list. Moving the last page up or the first page down does
        ' nothing.
        Dim oPage As PDFPage = CType(Me.m_Pages.Item(index), PDFPage)
        If moveup And (index = Me.m_Pages.Count - 1) Then
            Exit Sub
        ElseIf Not moveup And index = 0 Then
            Exit Sub
        ElseIf moveup Then 'move up
            Me.m_Pages.RemoveAt(index)
            Me.m_Pages.Insert(index + 1, oPage)
        Else
            Me.m_Pages.RemoveAt(index)
            Me.m_Pages.Insert(index - 1, oPage)
        End If
    End Sub
    ''' <summary>
    ''' remove a page 
    ''' </summary>
    Public Sub RemovePage(ByVal index As Int16) 'remove page in arraylist
        Me.m_Pages.RemoveAt(index)
    End Sub
    ''' <summary>
    ''' enter the key to use when persisting the document into the file system
    ''' if the key is not correct a message is displayed
    ''' </summary>
    Public Function SetRegistrationKey(ByVal key As String) As Boolean 'set the registration keys
        Dim oLic As New LicMgr()
        Dim SysUtil As New SystemUtility

        ' The key is checked against the device ID built from m_prog. On failure a message box
        ' is shown, which needs a UI, and any key accepted earlier stays in place.
        If oLic.IsLicenseValid(SysUtil.getDeviceID(Me.m_prog), key) <> True Then
            MsgBox(My.Resources.invalidKey & Me.m_regSite, MsgBoxStyle.Exclamation, "Registration")
            Return False
        Else
            Me.m_RegistrationKey = key
            Return True
        End If
    End Function
    ''' <summary>
    ''' save the doc to the file system
    ''' </summary>
    Public Sub Save(ByVal FileName As String) 'persit the document to file
        Dim page As PDFPage
        Dim oPDF As New PDF

        oPDF.EmbedFonts = Me.m_embedFonts
        ' All preview bitmaps are dropped before any page is written, and the collection below
        ' reclaims them.
        For Each page In Me.m_Pages
            page.deactivate()
        Next

        For Each page In Me.m_Pages
            ' Each page gets a fresh PDF page, in list order, with the document-wide image
            ' resolution.
            page.Save(oPDF.AddPage, Me.m_imageDpi)

        Next
        ' An empty key leaves the file unencrypted.
        If Me.m_EncryptKey <> "" Then
            oPDF.EncryptionPassword = Me.m_EncryptKey
        End If
        Try
            GC.Collect()
            GC.WaitForPendingFinalizers()
            Dim oSysUtil As New SystemUtility
            oPDF.Save(FileName, oSysUtil.getDeviceID(Me.m_prog), Me.m_RegistrationKey) 'currently you could save even if not registered
        Catch ex As Exception
            ' Any failure surfaces as this wrapper with the cause as InnerException, and
            ' PostSave is then skipped for every page.
            Throw New Exception("An error occurred when saving the document", ex)
        End Try
        oPDF = Nothing
        GC.Collect()
        GC.WaitForPendingFinalizers()
        ' Pages finish only after the PDF object has been released and collected.
        For Each page In Me.m_Pages
            page.PostSave()
        Next
    End Sub
    ''' <summary>
    ''' if set then the pdf doc is encrypted and the user must know the password to read the file
    ''' you must call this before getting or setting password on layers etc
    ''' </summary>
    Public Sub setEncryptionKey(ByVal key As String) 'possible password to view the pdf document
        Me.m_EncryptKey = key
    End Sub
    ''' <summary>
    ''' resolution used to save images
    ''' </summary>
    Public Sub ImageDpi(ByVal val As Int16) 'get the resolution used to save images but pages and layers are in points
        Me.m_imageDpi = val 'points / 72 is inches, default to 72
    End Sub
End Class
