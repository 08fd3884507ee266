''' <summary>
''' Holds shared program state in module-level fields: the images being worked on, a crop rectangle,
''' the use* settings that other code reads, sine and cosine tables, and the glyph list.
''' EdgeDetectDifference reads useBlackLevel as a fraction of 255. Serializable structures group the
''' options that can be saved. setDefaultProgramOptions fills DefaultProgramOptions and copies it
''' into CurrentProgramOptions; until it runs, both hold zero and Nothing fields.
''' </summary>
Public Module GlobalVariables
    Public orig_srcImage As Bitmap
    Public srcImage As Bitmap
    Public cropRect As Rectangle
    Public Const numSlices As Integer = 9
    ''' <summary>
    ''' Compared against 255 times this value in EdgeDetectDifference, so it acts as a fraction of
    ''' full channel brightness: 0.95 puts the cut at 242.25.
    ''' </summary>
    Public useBlackLevel As Single
    Public useFutoshikiTolerance As Integer
    Public useCellTolerance, useCellBorder As Integer
    Public useFutoshikiCheck As Integer
    Public usegridPercent As Integer
    Public useEmptyCell As String
    Public useEmptyFutoshiki As String
    Public useMaxOCR As Integer
    Public useIndividual As Boolean
    Public useSmoothScaling As Boolean
    Public useSamplingSize As Integer
    Public useEdgeDetection As Integer
    Public useEdgeThreshold As Integer
    Public useMonochromeMethod As Integer
    'Sin and cos tables.
    Public cSin, cCos As Double()

    ''' <summary>
    ''' Marked Serializable so it can be saved inside ProgramOptionsStructure, where each grid style
    ''' gets its own copy of these four values.
    ''' </summary>
    <Serializable()> _
    Public Structure GridDetectionStructure
        Public FutoshikiTolerance As Integer
        Public CellTolerance As Integer
        Public CellBorder As Integer
        Public gridPercent As Integer
    End Structure
    Public Enum OrientationType
        Horizontal = 0
        Vertical = 1
        Both = 2
    End Enum

    'Options that can be serialized - in order.
    <Serializable()> _
    Public Structure ProgramOptionsStructure
        ''' <summary>
        ''' Three complete GridDetectionStructure sets, one per grid style, each given its own
        ''' defaults in setDefaultProgramOptions.
        ''' </summary>
        Public standardGridDetection As GridDetectionStructure
        Public boxedFutoshikiGridDetection As GridDetectionStructure
        Public borderFutoshikiGridDetection As GridDetectionStructure
        Public BlackLevel As Single
        Public FutoshikiCheck As Integer
        Public EmptyCell As Integer
        Public EmptyFutoshiki As Integer
        Public MaxOCR As Integer
        Public IndividualGlyph As Boolean
        Public SmoothScaling As Boolean
        Public EdgeDetectionFilter As Integer
        Public EdgeThreshold As Integer
        Public MonochromeMethod As Integer
        Public AdaptiveThresholdSamplingSize As Integer
        ''' <summary>
        ''' OptionalField lets the runtime serializer read saved data that lacks MyPosition or
        ''' GrabRectangle, leaving those fields at their defaults.
        ''' </summary>
        <System.Runtime.Serialization.OptionalField()> _
        Public MyPosition As Point
        <System.Runtime.Serialization.OptionalField()> _
        Public GrabRectangle As Rectangle
    End Structure

    Public Structure interpretedGlyphStructure
        Public packedImage As packedImageStructure
        Public iValue As String
        Public irow As Integer
        Public icol As Integer
    End Structure

    ''' <summary>
    ''' bits is an array reference, so copying this structure shares the same byte array rather than
    ''' duplicating it.
    ''' </summary>
    <Serializable()> _
    Public Structure packedImageStructure
        Public width As Integer
        Public height As Integer
        Public bits() As Byte
        Public ignore As Boolean
    End Structure

    'Default Program Options
    Public DefaultProgramOptions As ProgramOptionsStructure
    Public CurrentProgramOptions As ProgramOptionsStructure
    ''' <summary>
    ''' Declared but not created here; it stays Nothing until a list is assigned to it.
    ''' </summary>
    Public interpretedGlyphs As List(Of interpretedGlyphStructure)

    ''' <summary>
    ''' Sets a default for every option except MyPosition and GrabRectangle, which keep the zero
    ''' Point and Rectangle.
    ''' </summary>
    Public Sub setDefaultProgramOptions()
        ' 0.95! is a Single literal, which matches the type of BlackLevel.
        DefaultProgramOptions.BlackLevel = 0.95!
        DefaultProgramOptions.standardGridDetection.FutoshikiTolerance = 10
        DefaultProgramOptions.standardGridDetection.CellTolerance = 15
        DefaultProgramOptions.standardGridDetection.CellBorder = 5
        DefaultProgramOptions.standardGridDetection.gridPercent = 85
        DefaultProgramOptions.boxedFutoshikiGridDetection.FutoshikiTolerance = 10
        DefaultProgramOptions.boxedFutoshikiGridDetection.CellTolerance = 10
        DefaultProgramOptions.boxedFutoshikiGridDetection.CellBorder = 5
        DefaultProgramOptions.boxedFutoshikiGridDetection.gridPercent = 40
        DefaultProgramOptions.borderFutoshikiGridDetection.FutoshikiTolerance = 10
        DefaultProgramOptions.borderFutoshikiGridDetection.CellTolerance = 12
        DefaultProgramOptions.borderFutoshikiGridDetection.CellBorder = 22
        DefaultProgramOptions.borderFutoshikiGridDetection.gridPercent = 75
        DefaultProgramOptions.FutoshikiCheck = 0
        DefaultProgramOptions.EmptyCell = 0
        DefaultProgramOptions.EmptyFutoshiki = 0
        DefaultProgramOptions.MaxOCR = 30000
        DefaultProgramOptions.IndividualGlyph = True
        DefaultProgramOptions.SmoothScaling = True
        DefaultProgramOptions.MonochromeMethod = 3
        DefaultProgramOptions.AdaptiveThresholdSamplingSize = 5
        DefaultProgramOptions.EdgeDetectionFilter = 0
        DefaultProgramOptions.EdgeThreshold = 1

        'Set the current to the same
        CurrentProgramOptions = DefaultProgramOptions
    End Sub

End Module
