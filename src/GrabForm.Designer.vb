<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GrabForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GrabForm))
        Me.outputText = New System.Windows.Forms.TextBox
        Me.ButtonLoad = New System.Windows.Forms.Button
        Me.ButtonAnalyse = New System.Windows.Forms.Button
        Me.futoshikiCheck = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.futoShikiTolerance = New System.Windows.Forms.NumericUpDown
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.cellBorderPct = New System.Windows.Forms.NumericUpDown
        Me.ButtonPaste = New System.Windows.Forms.Button
        Me.Label6 = New System.Windows.Forms.Label
        Me.blackLevel = New System.Windows.Forms.NumericUpDown
        Me.ButtonResetImage = New System.Windows.Forms.Button
        Me.ButtonCrop = New System.Windows.Forms.Button
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.cellTolerance = New System.Windows.Forms.NumericUpDown
        Me.grabImage = New System.Windows.Forms.Button
        Me.toggleFutoShiki = New System.Windows.Forms.Button
        Me.toggleCells = New System.Windows.Forms.Button
        Me.buttonInterpret = New System.Windows.Forms.Button
        Me.ButtonSave = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.gridPercent = New System.Windows.Forms.NumericUpDown
        Me.emptyCell = New System.Windows.Forms.ComboBox
        Me.emptyFutoshiki = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.buttonTrain = New System.Windows.Forms.Button
        Me.SmoothScalingCheckBox = New System.Windows.Forms.CheckBox
        Me.SamplingSize = New System.Windows.Forms.NumericUpDown
        Me.Label10 = New System.Windows.Forms.Label
        Me.IndividualOCRCheckBox = New System.Windows.Forms.CheckBox
        Me.ButtonDefaults = New System.Windows.Forms.Button
        Me.ButtonShow = New System.Windows.Forms.Button
        Me.Label11 = New System.Windows.Forms.Label
        Me.EdgeDetectionMode = New System.Windows.Forms.ComboBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.EdgeThreshold = New System.Windows.Forms.NumericUpDown
        Me.Label13 = New System.Windows.Forms.Label
        Me.MonochromeMethod = New System.Windows.Forms.ComboBox
        Me.srcPicture = New SudokuGrabber.ImagePanner
        Me.ButtonRotateCW = New System.Windows.Forms.Button
        Me.ButtonRotateAC = New System.Windows.Forms.Button
        Me.ButtonImport = New System.Windows.Forms.Button
        Me.ButtonExport = New System.Windows.Forms.Button
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        CType(Me.futoShikiTolerance, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cellBorderPct, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.blackLevel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cellTolerance, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridPercent, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SamplingSize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EdgeThreshold, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'outputText
        '
        Me.outputText.Font = New System.Drawing.Font("Courier New", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.outputText.Location = New System.Drawing.Point(480, 293)
        Me.outputText.Multiline = True
        Me.outputText.Name = "outputText"
        Me.outputText.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.outputText.Size = New System.Drawing.Size(389, 169)
        Me.outputText.TabIndex = 1
        '
        'ButtonLoad
        '
        Me.ButtonLoad.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonLoad.Location = New System.Drawing.Point(14, 468)
        Me.ButtonLoad.Name = "ButtonLoad"
        Me.ButtonLoad.Size = New System.Drawing.Size(56, 23)
        Me.ButtonLoad.TabIndex = 2
        Me.ButtonLoad.Text = "Load"
        Me.ButtonLoad.UseVisualStyleBackColor = True
        '
        'ButtonAnalyse
        '
        Me.ButtonAnalyse.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonAnalyse.Location = New System.Drawing.Point(138, 498)
        Me.ButtonAnalyse.Name = "ButtonAnalyse"
        Me.ButtonAnalyse.Size = New System.Drawing.Size(74, 23)
        Me.ButtonAnalyse.TabIndex = 3
        Me.ButtonAnalyse.Text = "Analyse"
        Me.ButtonAnalyse.UseVisualStyleBackColor = True
        '
        'futoshikiCheck
        '
        Me.futoshikiCheck.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.futoshikiCheck.FormattingEnabled = True
        Me.futoshikiCheck.Items.AddRange(New Object() {"None", "Boxed", "Cell Boundary"})
        Me.futoshikiCheck.Location = New System.Drawing.Point(596, 18)
        Me.futoshikiCheck.Name = "futoshikiCheck"
        Me.futoshikiCheck.Size = New System.Drawing.Size(109, 21)
        Me.futoshikiCheck.TabIndex = 4
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(492, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(98, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Futoshiki Check"
        '
        'futoShikiTolerance
        '
        Me.futoShikiTolerance.Location = New System.Drawing.Point(806, 18)
        Me.futoShikiTolerance.Maximum = New Decimal(New Integer() {25, 0, 0, 0})
        Me.futoShikiTolerance.Minimum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.futoShikiTolerance.Name = "futoShikiTolerance"
        Me.futoShikiTolerance.Size = New System.Drawing.Size(53, 20)
        Me.futoShikiTolerance.TabIndex = 6
        Me.futoShikiTolerance.Value = New Decimal(New Integer() {15, 0, 0, 0})
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(712, 21)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 13)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Boundary Size"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(477, 118)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(113, 13)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Cell Interior Border"
        '
        'cellBorderPct
        '
        Me.cellBorderPct.Location = New System.Drawing.Point(596, 114)
        Me.cellBorderPct.Maximum = New Decimal(New Integer() {25, 0, 0, 0})
        Me.cellBorderPct.Name = "cellBorderPct"
        Me.cellBorderPct.Size = New System.Drawing.Size(41, 20)
        Me.cellBorderPct.TabIndex = 9
        Me.cellBorderPct.Value = New Decimal(New Integer() {16, 0, 0, 0})
        '
        'ButtonPaste
        '
        Me.ButtonPaste.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonPaste.Location = New System.Drawing.Point(76, 468)
        Me.ButtonPaste.Name = "ButtonPaste"
        Me.ButtonPaste.Size = New System.Drawing.Size(58, 23)
        Me.ButtonPaste.TabIndex = 14
        Me.ButtonPaste.Text = "Paste"
        Me.ButtonPaste.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(695, 185)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(86, 13)
        Me.Label6.TabIndex = 15
        Me.Label6.Text = """Black"" Level"
        '
        'blackLevel
        '
        Me.blackLevel.DecimalPlaces = 2
        Me.blackLevel.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.blackLevel.Location = New System.Drawing.Point(789, 183)
        Me.blackLevel.Maximum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.blackLevel.Minimum = New Decimal(New Integer() {7, 0, 0, 65536})
        Me.blackLevel.Name = "blackLevel"
        Me.blackLevel.Size = New System.Drawing.Size(53, 20)
        Me.blackLevel.TabIndex = 16
        Me.blackLevel.Value = New Decimal(New Integer() {9, 0, 0, 65536})
        '
        'ButtonResetImage
        '
        Me.ButtonResetImage.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonResetImage.Location = New System.Drawing.Point(370, 468)
        Me.ButtonResetImage.Name = "ButtonResetImage"
        Me.ButtonResetImage.Size = New System.Drawing.Size(83, 23)
        Me.ButtonResetImage.TabIndex = 17
        Me.ButtonResetImage.Text = "Reset"
        Me.ButtonResetImage.UseVisualStyleBackColor = True
        '
        'ButtonCrop
        '
        Me.ButtonCrop.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonCrop.Location = New System.Drawing.Point(138, 468)
        Me.ButtonCrop.Name = "ButtonCrop"
        Me.ButtonCrop.Size = New System.Drawing.Size(74, 23)
        Me.ButtonCrop.TabIndex = 18
        Me.ButtonCrop.Text = "Crop"
        Me.ButtonCrop.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(638, 118)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(51, 13)
        Me.Label7.TabIndex = 20
        Me.Label7.Text = "Percent"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(499, 57)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(91, 13)
        Me.Label8.TabIndex = 22
        Me.Label8.Text = "Grid Tolerance"
        '
        'cellTolerance
        '
        Me.cellTolerance.Location = New System.Drawing.Point(596, 55)
        Me.cellTolerance.Maximum = New Decimal(New Integer() {25, 0, 0, 0})
        Me.cellTolerance.Minimum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.cellTolerance.Name = "cellTolerance"
        Me.cellTolerance.Size = New System.Drawing.Size(53, 20)
        Me.cellTolerance.TabIndex = 21
        Me.cellTolerance.Value = New Decimal(New Integer() {15, 0, 0, 0})
        '
        'grabImage
        '
        Me.grabImage.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grabImage.Location = New System.Drawing.Point(14, 497)
        Me.grabImage.Name = "grabImage"
        Me.grabImage.Size = New System.Drawing.Size(58, 23)
        Me.grabImage.TabIndex = 23
        Me.grabImage.Text = "Grab"
        Me.grabImage.UseVisualStyleBackColor = True
        '
        'toggleFutoShiki
        '
        Me.toggleFutoShiki.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.toggleFutoShiki.Location = New System.Drawing.Point(281, 497)
        Me.toggleFutoShiki.Name = "toggleFutoShiki"
        Me.toggleFutoShiki.Size = New System.Drawing.Size(83, 23)
        Me.toggleFutoShiki.TabIndex = 24
        Me.toggleFutoShiki.Text = "Futoshiki"
        Me.toggleFutoShiki.UseVisualStyleBackColor = True
        '
        'toggleCells
        '
        Me.toggleCells.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.toggleCells.Location = New System.Drawing.Point(370, 497)
        Me.toggleCells.Name = "toggleCells"
        Me.toggleCells.Size = New System.Drawing.Size(83, 23)
        Me.toggleCells.TabIndex = 25
        Me.toggleCells.Text = "Cells"
        Me.toggleCells.UseVisualStyleBackColor = True
        '
        'buttonInterpret
        '
        Me.buttonInterpret.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.buttonInterpret.Location = New System.Drawing.Point(480, 497)
        Me.buttonInterpret.Name = "buttonInterpret"
        Me.buttonInterpret.Size = New System.Drawing.Size(84, 23)
        Me.buttonInterpret.TabIndex = 26
        Me.buttonInterpret.Text = "Interpret"
        Me.buttonInterpret.UseVisualStyleBackColor = True
        '
        'ButtonSave
        '
        Me.ButtonSave.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonSave.Location = New System.Drawing.Point(219, 498)
        Me.ButtonSave.Name = "ButtonSave"
        Me.ButtonSave.Size = New System.Drawing.Size(56, 23)
        Me.ButtonSave.TabIndex = 27
        Me.ButtonSave.Text = "Save"
        Me.ButtonSave.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(686, 57)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(112, 13)
        Me.Label4.TabIndex = 28
        Me.Label4.Text = "Grid Completeness"
        '
        'gridPercent
        '
        Me.gridPercent.Location = New System.Drawing.Point(806, 55)
        Me.gridPercent.Minimum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.gridPercent.Name = "gridPercent"
        Me.gridPercent.Size = New System.Drawing.Size(53, 20)
        Me.gridPercent.TabIndex = 29
        Me.gridPercent.Value = New Decimal(New Integer() {40, 0, 0, 0})
        '
        'emptyCell
        '
        Me.emptyCell.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.emptyCell.FormattingEnabled = True
        Me.emptyCell.Items.AddRange(New Object() {".", "0", "_"})
        Me.emptyCell.Location = New System.Drawing.Point(806, 116)
        Me.emptyCell.Name = "emptyCell"
        Me.emptyCell.Size = New System.Drawing.Size(53, 21)
        Me.emptyCell.TabIndex = 30
        '
        'emptyFutoshiki
        '
        Me.emptyFutoshiki.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.emptyFutoshiki.FormattingEnabled = True
        Me.emptyFutoshiki.Items.AddRange(New Object() {".", "?", "_"})
        Me.emptyFutoshiki.Location = New System.Drawing.Point(806, 86)
        Me.emptyFutoshiki.Name = "emptyFutoshiki"
        Me.emptyFutoshiki.Size = New System.Drawing.Size(53, 21)
        Me.emptyFutoshiki.TabIndex = 31
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(729, 119)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(71, 13)
        Me.Label5.TabIndex = 32
        Me.Label5.Text = "Empty Digit"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(685, 88)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(115, 13)
        Me.Label9.TabIndex = 33
        Me.Label9.Text = "Unknown Futushiki"
        '
        'buttonTrain
        '
        Me.buttonTrain.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.buttonTrain.Location = New System.Drawing.Point(76, 498)
        Me.buttonTrain.Name = "buttonTrain"
        Me.buttonTrain.Size = New System.Drawing.Size(56, 23)
        Me.buttonTrain.TabIndex = 34
        Me.buttonTrain.Text = "Train"
        Me.buttonTrain.UseVisualStyleBackColor = True
        '
        'SmoothScalingCheckBox
        '
        Me.SmoothScalingCheckBox.AutoSize = True
        Me.SmoothScalingCheckBox.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.SmoothScalingCheckBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SmoothScalingCheckBox.Location = New System.Drawing.Point(495, 183)
        Me.SmoothScalingCheckBox.Name = "SmoothScalingCheckBox"
        Me.SmoothScalingCheckBox.Size = New System.Drawing.Size(114, 17)
        Me.SmoothScalingCheckBox.TabIndex = 36
        Me.SmoothScalingCheckBox.Text = "Smooth Scaling"
        Me.SmoothScalingCheckBox.UseVisualStyleBackColor = True
        '
        'SamplingSize
        '
        Me.SamplingSize.Location = New System.Drawing.Point(719, 259)
        Me.SamplingSize.Maximum = New Decimal(New Integer() {6, 0, 0, 0})
        Me.SamplingSize.Name = "SamplingSize"
        Me.SamplingSize.Size = New System.Drawing.Size(33, 20)
        Me.SamplingSize.TabIndex = 38
        Me.SamplingSize.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(665, 263)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(48, 13)
        Me.Label10.TabIndex = 39
        Me.Label10.Text = "Sample"
        '
        'IndividualOCRCheckBox
        '
        Me.IndividualOCRCheckBox.AutoSize = True
        Me.IndividualOCRCheckBox.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.IndividualOCRCheckBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IndividualOCRCheckBox.Location = New System.Drawing.Point(485, 155)
        Me.IndividualOCRCheckBox.Name = "IndividualOCRCheckBox"
        Me.IndividualOCRCheckBox.Size = New System.Drawing.Size(124, 17)
        Me.IndividualOCRCheckBox.TabIndex = 40
        Me.IndividualOCRCheckBox.Text = "Use Precise OCR"
        Me.IndividualOCRCheckBox.UseVisualStyleBackColor = True
        '
        'ButtonDefaults
        '
        Me.ButtonDefaults.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonDefaults.Location = New System.Drawing.Point(786, 263)
        Me.ButtonDefaults.Name = "ButtonDefaults"
        Me.ButtonDefaults.Size = New System.Drawing.Size(83, 23)
        Me.ButtonDefaults.TabIndex = 41
        Me.ButtonDefaults.Text = "Default"
        Me.ButtonDefaults.UseVisualStyleBackColor = True
        '
        'ButtonShow
        '
        Me.ButtonShow.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonShow.Location = New System.Drawing.Point(281, 468)
        Me.ButtonShow.Name = "ButtonShow"
        Me.ButtonShow.Size = New System.Drawing.Size(83, 23)
        Me.ButtonShow.TabIndex = 43
        Me.ButtonShow.Text = "Show"
        Me.ButtonShow.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(473, 230)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(95, 13)
        Me.Label11.TabIndex = 44
        Me.Label11.Text = "Edge Detection"
        '
        'EdgeDetectionMode
        '
        Me.EdgeDetectionMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.EdgeDetectionMode.FormattingEnabled = True
        Me.EdgeDetectionMode.Items.AddRange(New Object() {"None", "Enhance", "Detect", "FindAll"})
        Me.EdgeDetectionMode.Location = New System.Drawing.Point(574, 227)
        Me.EdgeDetectionMode.Name = "EdgeDetectionMode"
        Me.EdgeDetectionMode.Size = New System.Drawing.Size(75, 21)
        Me.EdgeDetectionMode.TabIndex = 45
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(665, 230)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(33, 13)
        Me.Label12.TabIndex = 46
        Me.Label12.Text = "Limit"
        '
        'EdgeThreshold
        '
        Me.EdgeThreshold.Location = New System.Drawing.Point(704, 227)
        Me.EdgeThreshold.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.EdgeThreshold.Name = "EdgeThreshold"
        Me.EdgeThreshold.Size = New System.Drawing.Size(43, 20)
        Me.EdgeThreshold.TabIndex = 47
        Me.EdgeThreshold.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(473, 263)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(79, 13)
        Me.Label13.TabIndex = 48
        Me.Label13.Text = "Monochrome"
        '
        'MonochromeMethod
        '
        Me.MonochromeMethod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.MonochromeMethod.FormattingEnabled = True
        Me.MonochromeMethod.Items.AddRange(New Object() {"None", "GrayScale", "Simple B/W", "Adaptive"})
        Me.MonochromeMethod.Location = New System.Drawing.Point(558, 259)
        Me.MonochromeMethod.Name = "MonochromeMethod"
        Me.MonochromeMethod.Size = New System.Drawing.Size(91, 21)
        Me.MonochromeMethod.TabIndex = 49
        '
        'srcPicture
        '
        Me.srcPicture.allowSelect = True
        Me.srcPicture.AutoScroll = True
        Me.srcPicture.AutoScrollMargin = New System.Drawing.Size(10, 10)
        Me.srcPicture.AutoScrollMinSize = New System.Drawing.Size(10, 10)
        Me.srcPicture.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.srcPicture.Image = Nothing
        Me.srcPicture.initialimage = Nothing
        Me.srcPicture.Location = New System.Drawing.Point(12, 12)
        Me.srcPicture.Name = "srcPicture"
        Me.srcPicture.Origin = New System.Drawing.Point(0, 0)
        Me.srcPicture.SelectRectangle = New System.Drawing.Rectangle(0, 0, 0, 0)
        Me.srcPicture.showCells = False
        Me.srcPicture.showFutoShiki = False
        Me.srcPicture.Size = New System.Drawing.Size(450, 450)
        Me.srcPicture.TabIndex = 19
        '
        'ButtonRotateCW
        '
        Me.ButtonRotateCW.FlatAppearance.BorderSize = 0
        Me.ButtonRotateCW.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonRotateCW.Image = CType(resources.GetObject("ButtonRotateCW.Image"), System.Drawing.Image)
        Me.ButtonRotateCW.Location = New System.Drawing.Point(252, 468)
        Me.ButtonRotateCW.Name = "ButtonRotateCW"
        Me.ButtonRotateCW.Size = New System.Drawing.Size(23, 23)
        Me.ButtonRotateCW.TabIndex = 50
        Me.ButtonRotateCW.UseVisualStyleBackColor = True
        '
        'ButtonRotateAC
        '
        Me.ButtonRotateAC.FlatAppearance.BorderSize = 0
        Me.ButtonRotateAC.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonRotateAC.Image = CType(resources.GetObject("ButtonRotateAC.Image"), System.Drawing.Image)
        Me.ButtonRotateAC.Location = New System.Drawing.Point(218, 468)
        Me.ButtonRotateAC.Name = "ButtonRotateAC"
        Me.ButtonRotateAC.Size = New System.Drawing.Size(24, 23)
        Me.ButtonRotateAC.TabIndex = 51
        Me.ButtonRotateAC.UseVisualStyleBackColor = True
        '
        'ButtonImport
        '
        Me.ButtonImport.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonImport.Location = New System.Drawing.Point(786, 238)
        Me.ButtonImport.Name = "ButtonImport"
        Me.ButtonImport.Size = New System.Drawing.Size(83, 23)
        Me.ButtonImport.TabIndex = 52
        Me.ButtonImport.Text = "Import"
        Me.ButtonImport.UseVisualStyleBackColor = True
        '
        'ButtonExport
        '
        Me.ButtonExport.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonExport.Location = New System.Drawing.Point(786, 213)
        Me.ButtonExport.Name = "ButtonExport"
        Me.ButtonExport.Size = New System.Drawing.Size(83, 23)
        Me.ButtonExport.TabIndex = 53
        Me.ButtonExport.Text = "Export"
        Me.ButtonExport.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'GrabForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(885, 533)
        Me.Controls.Add(Me.ButtonExport)
        Me.Controls.Add(Me.ButtonImport)
        Me.Controls.Add(Me.ButtonRotateAC)
        Me.Controls.Add(Me.ButtonRotateCW)
        Me.Controls.Add(Me.MonochromeMethod)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.EdgeThreshold)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.EdgeDetectionMode)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.ButtonShow)
        Me.Controls.Add(Me.ButtonDefaults)
        Me.Controls.Add(Me.IndividualOCRCheckBox)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.SamplingSize)
        Me.Controls.Add(Me.SmoothScalingCheckBox)
        Me.Controls.Add(Me.buttonTrain)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.emptyFutoshiki)
        Me.Controls.Add(Me.emptyCell)
        Me.Controls.Add(Me.gridPercent)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.ButtonSave)
        Me.Controls.Add(Me.buttonInterpret)
        Me.Controls.Add(Me.toggleCells)
        Me.Controls.Add(Me.toggleFutoShiki)
        Me.Controls.Add(Me.grabImage)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.cellTolerance)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.srcPicture)
        Me.Controls.Add(Me.ButtonCrop)
        Me.Controls.Add(Me.ButtonResetImage)
        Me.Controls.Add(Me.blackLevel)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.ButtonPaste)
        Me.Controls.Add(Me.cellBorderPct)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.futoShikiTolerance)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.futoshikiCheck)
        Me.Controls.Add(Me.ButtonAnalyse)
        Me.Controls.Add(Me.ButtonLoad)
        Me.Controls.Add(Me.outputText)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(895, 569)
        Me.MinimumSize = New System.Drawing.Size(895, 569)
        Me.Name = "GrabForm"
        Me.Text = "Sudoku Grabber"
        CType(Me.futoShikiTolerance, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cellBorderPct, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.blackLevel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cellTolerance, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridPercent, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SamplingSize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EdgeThreshold, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents outputText As System.Windows.Forms.TextBox
    Friend WithEvents ButtonLoad As System.Windows.Forms.Button
    Friend WithEvents ButtonAnalyse As System.Windows.Forms.Button
    Friend WithEvents futoshikiCheck As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents futoShikiTolerance As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cellBorderPct As System.Windows.Forms.NumericUpDown
    Friend WithEvents ButtonPaste As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents blackLevel As System.Windows.Forms.NumericUpDown
    Friend WithEvents ButtonResetImage As System.Windows.Forms.Button
    Friend WithEvents ButtonCrop As System.Windows.Forms.Button
    Friend WithEvents srcPicture As SudokuGrabber.ImagePanner
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cellTolerance As System.Windows.Forms.NumericUpDown
    Friend WithEvents grabImage As System.Windows.Forms.Button
    Friend WithEvents toggleFutoShiki As System.Windows.Forms.Button
    Friend WithEvents toggleCells As System.Windows.Forms.Button
    Friend WithEvents buttonInterpret As System.Windows.Forms.Button
    Friend WithEvents ButtonSave As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents gridPercent As System.Windows.Forms.NumericUpDown
    Friend WithEvents emptyCell As System.Windows.Forms.ComboBox
    Friend WithEvents emptyFutoshiki As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents buttonTrain As System.Windows.Forms.Button
    Friend WithEvents SmoothScalingCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SamplingSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents IndividualOCRCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonDefaults As System.Windows.Forms.Button
    Friend WithEvents ButtonShow As System.Windows.Forms.Button
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents EdgeDetectionMode As System.Windows.Forms.ComboBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents EdgeThreshold As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents MonochromeMethod As System.Windows.Forms.ComboBox
    Friend WithEvents ButtonRotateCW As System.Windows.Forms.Button
    Friend WithEvents ButtonRotateAC As System.Windows.Forms.Button
    Friend WithEvents ButtonImport As System.Windows.Forms.Button
    Friend WithEvents ButtonExport As System.Windows.Forms.Button
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog

End Class
