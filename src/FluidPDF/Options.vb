Imports System.IO
Public Class Options
    ''' <summary>
    ''' These defaults hold until Load finds a saved file. Only the width, dpi, both keys, trialDocs
    ''' and the metric flag are written to disk.
    ''' </summary>
    Public initialImageWidth As Short = 75
    Public rotateUnits As Short = 5
    Public moveUnits As Short = 5
    Public scaleUnits As Short = 5
    Public stretchUnits As Short = 5
    Public encryptionKey As String = ""
    Public registrationKey As String = ""
    Public trialDocs As Short = 0
    Public imageDpi As Short = 72
    Public useMetricUnits As Boolean = False
    Private Const CONFFILENAME As String = "FluidPDF.conf"

    ''' <summary>
    ''' Writes the fields with BinaryWriter in a fixed order, and Load reads them back in that same
    ''' order. Each Short takes two bytes and each string is length-prefixed, so reordering either
    ''' method breaks files already saved.
    ''' </summary>
    Public Sub Save()
        Dim thePath As String
        thePath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\SelvaTro\"
        Directory.CreateDirectory(thePath)
        Dim fs As FileStream = File.OpenWrite(thePath + CONFFILENAME)
        Dim bw As BinaryWriter = New System.IO.BinaryWriter(fs)
        bw.Write(Me.initialImageWidth)
        bw.Write(Me.imageDpi)
        bw.Write(Me.encryptionKey)
        bw.Write(Me.registrationKey)
        bw.Write(Me.trialDocs)
        bw.Write(Me.useMetricUnits)
        fs.Close()
    End Sub
    ''' <summary>
    ''' Leaves the current field values untouched when no file exists.
    ''' </summary>
    Public Sub Load()
        Dim thePath As String
        thePath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\SelvaTro\"
        If Not File.Exists(thePath + CONFFILENAME) Then
            Return
        End If

        Dim fs As FileStream = File.OpenRead(thePath + CONFFILENAME)
        Dim br As BinaryReader = New BinaryReader(fs)
        ' If the file ends early or is malformed, the exception is swallowed. Fields read before
        ' the failure keep their file values, and the rest keep their prior values.
        Try
            Me.initialImageWidth = br.ReadInt16
            ' Clamps the width to 1..200, so a stored 250 becomes 200.
            If Me.initialImageWidth < 1 Then
                Me.initialImageWidth = 1
            End If
            If Me.initialImageWidth > 200 Then
                Me.initialImageWidth = 200
            End If
            Me.imageDpi = br.ReadInt16
            ' Clamps the DPI to 72..300, the same range the dialog enforces on Done.
            If Me.imageDpi < 72 Then
                Me.imageDpi = 72
            End If
            If Me.imageDpi > 300 Then
                Me.imageDpi = 300
            End If
            Me.encryptionKey = br.ReadString
            Me.registrationKey = br.ReadString()
            Me.trialDocs = br.ReadInt16
            Me.useMetricUnits = br.ReadBoolean()
        Catch ex As Exception
        End Try
        fs.Close()


    End Sub
End Class
