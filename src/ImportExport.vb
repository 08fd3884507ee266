Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary

''' <summary>
''' Stores the program options and the learned digit samples in files, with the .NET serializer
''' that the Serializable and OptionalField attributes of their structures are for.
''' </summary>
Public Module ImportExport

    ''' <summary>
    ''' Starts from the defaults, then takes the options stored beside the program; a missing or
    ''' unreadable file leaves the defaults.
    ''' </summary>
    Public Sub LoadProgramOptions()
        setDefaultProgramOptions()
        Try
            importSolverOptions(Application.StartupPath & "\ProgramOptions.bin")
        Catch
        End Try
    End Sub

    Public Sub SaveProgramOptions()
        exportSolverOptions(Application.StartupPath & "\ProgramOptions.bin")
    End Sub

    Public Sub exportSolverOptions(ByVal fileName As String)
        Using stream As New FileStream(fileName, FileMode.Create)
            Dim formatter As New BinaryFormatter()
            formatter.Serialize(stream, CurrentProgramOptions)
        End Using
    End Sub

    ''' <summary>
    ''' An unreadable file throws and leaves CurrentProgramOptions as it was.
    ''' </summary>
    Public Sub importSolverOptions(ByVal fileName As String)
        Using stream As New FileStream(fileName, FileMode.Open, FileAccess.Read)
            Dim formatter As New BinaryFormatter()
            CurrentProgramOptions = CType(formatter.Deserialize(stream), ProgramOptionsStructure)
        End Using
    End Sub

    ''' <summary>
    ''' One bit per pixel, row by row, set where the pixel is black.
    ''' </summary>
    Public Function packImage(ByVal image As Bitmap) As packedImageStructure
        Dim packed As packedImageStructure
        Dim i As Integer
        packed.width = image.Width
        packed.height = image.Height
        ReDim packed.bits((image.Width * image.Height + 7) \ 8 - 1)
        For y = 0 To image.Height - 1
            For x = 0 To image.Width - 1
                If Utils.IsBlack(image, x, y) Then
                    i = y * image.Width + x
                    packed.bits(i \ 8) = packed.bits(i \ 8) Or CByte(1 << (i Mod 8))
                End If
            Next
        Next
        Return packed
    End Function

    Public Function unpackImage(ByVal packed As packedImageStructure) As Bitmap
        Dim image As New Bitmap(packed.width, packed.height, Imaging.PixelFormat.Format24bppRgb)
        Dim i As Integer
        For y = 0 To packed.height - 1
            For x = 0 To packed.width - 1
                i = y * packed.width + x
                If (packed.bits(i \ 8) And (1 << (i Mod 8))) <> 0 Then
                    image.SetPixel(x, y, Color.Black)
                Else
                    image.SetPixel(x, y, Color.White)
                End If
            Next
        Next
        Return image
    End Function

    ''' <summary>
    ''' Writes the nine per-digit sample lists, index 0 holding digit 1.
    ''' </summary>
    Public Sub SavePackedImages(ByVal images() As List(Of packedImageStructure), ByVal fileName As String)
        Using stream As New FileStream(fileName, FileMode.Create)
            Dim formatter As New BinaryFormatter()
            formatter.Serialize(stream, images)
        End Using
    End Sub

    ''' <summary>
    ''' Returns Nothing when the file is not there.
    ''' </summary>
    Public Function LoadPackedImages(ByVal fileName As String) As List(Of packedImageStructure)()
        If Not File.Exists(fileName) Then
            Return Nothing
        End If
        Using stream As New FileStream(fileName, FileMode.Open, FileAccess.Read)
            Dim formatter As New BinaryFormatter()
            Return CType(formatter.Deserialize(stream), List(Of packedImageStructure)())
        End Using
    End Function

End Module
