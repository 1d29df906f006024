' Declares the state of a Windows Forms window. Every control, dialog and timer sits in a Friend
' WithEvents field, so handlers bound with Handles clauses follow whichever instance the field
' holds. The Private fields after them hold numbers, colors, arrays, file streams and flags that
' persist from one event to the next. None of these fields is given an initializer, so each starts
' at its type's default value: zero, False, Color.Empty or Nothing. A GDI BitBlt import allows
' block copies between device contexts alongside System.Drawing.
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.IO
Imports System.Threading
Imports System.Resources

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public NotInheritable Class MainForm3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds non-visual components. A component constructed with this container adds itself to it,
    ''' so disposing the container disposes that component too. The field stays Nothing until
    ''' something assigns it, so disposal code must test for Nothing before calling Dispose on it.
    ''' </summary>
    Private _components As System.ComponentModel.IContainer
    ''' <summary>
    ''' VB turns a WithEvents field into a property. Assigning a new instance detaches every
    ''' Handles-bound handler from the old object and attaches it to the new one, and assigning
    ''' Nothing leaves the handlers attached to nothing.
    ''' </summary>
    Friend WithEvents MainMenu As System.Windows.Forms.MenuStrip
    Friend WithEvents FileMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ClMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeviceMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' A Windows Forms Timer raises Tick on the UI thread through the message loop, so Tick
    ''' handlers never overlap each other or input events. A slow Tick handler therefore freezes the
    ''' window. Ticks that fall due while the thread is busy are merged rather than queued, so a
    ''' handler cannot count ticks to measure elapsed time.
    ''' </summary>
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    ''' <summary>
    ''' FileName holds a usable path only after ShowDialog returns DialogResult.OK. On Cancel it
    ''' keeps whatever it held before, so callers must check the result first.
    ''' </summary>
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents Timer4 As System.Windows.Forms.Timer
    ''' <summary>
    ''' Each ColorDialog keeps its own Color and CustomColors between showings, so this dialog and
    ''' ColorDialog8 each remember a separate last choice.
    ''' </summary>
    Friend WithEvents ColorDialog7 As System.Windows.Forms.ColorDialog
    Friend WithEvents ColorDialog8 As System.Windows.Forms.ColorDialog
    ''' <summary>
    ''' Font holds the chosen font only after ShowDialog returns OK, and each FontDialog instance
    ''' remembers its own last selection.
    ''' </summary>
    Friend WithEvents FontDialog1 As System.Windows.Forms.FontDialog
    Friend WithEvents ColorDialog6 As System.Windows.Forms.ColorDialog
    Friend WithEvents Timer5 As System.Windows.Forms.Timer
    Friend WithEvents StatusLabel2 As System.Windows.Forms.ToolStripStatusLabel
    ''' <summary>
    ''' The field has the same name as its type. Inside this class the bare name StatusStrip binds
    ''' to the field, which is why every declaration here spells the type out in full as
    ''' System.Windows.Forms.
    ''' </summary>
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ContextItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GroupBox18 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents ColorDialog9 As System.Windows.Forms.ColorDialog
    Friend WithEvents ColorDialog2 As System.Windows.Forms.ColorDialog
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents Timer7 As System.Windows.Forms.Timer
    Friend WithEvents SettingMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FontDialog2 As System.Windows.Forms.FontDialog
    Friend WithEvents Timer8 As System.Windows.Forms.Timer
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents PictureBox7 As System.Windows.Forms.PictureBox
    Friend WithEvents Button7 As System.Windows.Forms.Button
    ''' <summary>
    ''' With Multiselect off, only FileName is filled. CheckFileExists defaults to True, so the path
    ''' existed when the user picked it, but the file can still vanish before it is opened.
    ''' </summary>
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ColorDialog3 As System.Windows.Forms.ColorDialog
    Friend WithEvents OpenFileDialog2 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents Timer13 As System.Windows.Forms.Timer
    Friend WithEvents ColorDialog4 As System.Windows.Forms.ColorDialog
    Friend WithEvents OpenFileDialog3 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ExportTimer As System.Windows.Forms.Timer
    Friend WithEvents Timer15 As System.Windows.Forms.Timer
    Friend WithEvents Timer16 As System.Windows.Forms.Timer
    Friend WithEvents Button16 As System.Windows.Forms.Button
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Timer14 As System.Windows.Forms.Timer
    ''' <summary>
    ''' Setting Value below Minimum or above Maximum throws ArgumentOutOfRangeException. For
    ''' example, with the default range of 0 to 100, assigning 101 throws, so a computed progress
    ''' value must be clamped first.
    ''' </summary>
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents Timer17 As System.Windows.Forms.Timer
    Friend WithEvents Button21 As System.Windows.Forms.Button
    Friend WithEvents Timer18 As System.Windows.Forms.Timer
    Friend WithEvents Button22 As System.Windows.Forms.Button
    Friend WithEvents Timer19 As System.Windows.Forms.Timer
    ''' <summary>
    ''' SelectedIndex is -1 while nothing is selected. Indexing Items with it in that state throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Friend WithEvents ListBox3 As System.Windows.Forms.ListBox
    ''' <summary>
    ''' SelectedIndex is also -1 when nothing is chosen. With the DropDown style the user can type
    ''' Text that matches no item, so Text and SelectedItem can disagree.
    ''' </summary>
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Button26 As System.Windows.Forms.Button
    Friend WithEvents Timer20 As System.Windows.Forms.Timer
    Friend WithEvents Timer21 As System.Windows.Forms.Timer
    Friend WithEvents Timer22 As System.Windows.Forms.Timer
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents Timer23 As System.Windows.Forms.Timer
    Friend WithEvents Timer24 As System.Windows.Forms.Timer
    Friend WithEvents Timer25 As System.Windows.Forms.Timer
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Button17 As System.Windows.Forms.Button
    Friend WithEvents Label19 As System.Windows.Forms.Label
    ''' <summary>
    ''' VB accepts Unicode letters in identifiers, so this name and the similar ones further down
    ''' are ordinary field names and must be referenced exactly as written.
    ''' </summary>
    Friend WithEvents ماژولToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GroupBox11 As System.Windows.Forms.GroupBox
    Friend WithEvents ComboBox7 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents OpenFileDialog4 As System.Windows.Forms.OpenFileDialog
    ''' <summary>
    ''' SelectedNode is Nothing until a node is selected. Nodes nest through each node's Nodes
    ''' collection, and Level is 0 for a root node, 1 for its child and so on.
    ''' </summary>
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents ContextMenuStrip2 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents اضافهکردنناحیهToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents متنToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents تاریخToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    ''' <summary>
    ''' This field is named exactly like the ToolStripMenuItem type. Inside the class the bare name
    ''' binds to the field, so any reference to the type must be qualified.
    ''' </summary>
    Friend WithEvents ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents حذفبرنامهToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStrip3 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents حذفناحیهToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ComboBox13 As System.Windows.Forms.ComboBox
    Friend WithEvents PictureBox11 As System.Windows.Forms.PictureBox
    Friend WithEvents Timer100 As System.Windows.Forms.Timer
    Friend WithEvents PictureBox12 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox15 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox14 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox13 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox20 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox19 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox18 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox17 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox16 As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label800 As System.Windows.Forms.Label
    ''' <summary>
    ''' Value is a Decimal and must lie between Minimum and Maximum, or ArgumentOutOfRangeException
    ''' is thrown. Converting it into the Short or Byte fields with CShort or CByte uses banker's
    ''' rounding: CShort(2.5D) gives 2 and CShort(3.5D) gives 4.
    ''' </summary>
    Friend WithEvents NumericUpDown1800 As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupBox13 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox14 As System.Windows.Forms.GroupBox
    Friend WithEvents Button203 As System.Windows.Forms.Button
    Friend WithEvents Button202 As System.Windows.Forms.Button
    Friend WithEvents PictureBox206 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox205 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox204 As System.Windows.Forms.PictureBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents PictureBox203 As System.Windows.Forms.PictureBox
    Friend WithEvents NumericUpDown203 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown303 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown202 As System.Windows.Forms.NumericUpDown
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents PictureBox202 As System.Windows.Forms.PictureBox
    Friend WithEvents CheckBox102 As System.Windows.Forms.CheckBox
    Friend WithEvents NumericUpDown302 As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupBox15 As System.Windows.Forms.GroupBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown101 As System.Windows.Forms.NumericUpDown
    Friend WithEvents CountLabel2 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown100 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents ComboBox200 As System.Windows.Forms.ComboBox
    Friend WithEvents PictureBox800 As System.Windows.Forms.PictureBox
    Friend WithEvents CheckBox700 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox300 As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' RadioButtons that share a parent container uncheck one another automatically while AutoCheck
    ''' is on. Buttons in different GroupBoxes or Panels form separate groups.
    ''' </summary>
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents NumericUpDown1300 As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupBox16 As System.Windows.Forms.GroupBox
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown500 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label900 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1300 As System.Windows.Forms.PictureBox
    Friend WithEvents CheckBox800 As System.Windows.Forms.CheckBox
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton400 As System.Windows.Forms.RadioButton
    Friend WithEvents TextBox800 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox400 As System.Windows.Forms.CheckBox
    Friend WithEvents NumericUpDown1500 As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupBox17 As System.Windows.Forms.GroupBox
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown400 As System.Windows.Forms.NumericUpDown
    Friend WithEvents PictureBox700 As System.Windows.Forms.PictureBox
    Friend WithEvents CheckBox600 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox200 As System.Windows.Forms.CheckBox
    Friend WithEvents NumericUpDown700 As System.Windows.Forms.NumericUpDown
    Friend WithEvents ComboBox300 As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox19 As System.Windows.Forms.GroupBox
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown201 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown300 As System.Windows.Forms.NumericUpDown
    Friend WithEvents ComboBox100 As System.Windows.Forms.ComboBox
    Friend WithEvents PictureBox200 As System.Windows.Forms.PictureBox
    Friend WithEvents CheckBox500 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox100 As System.Windows.Forms.CheckBox
    Friend WithEvents NumericUpDown200 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Timer200 As System.Windows.Forms.Timer
    Friend WithEvents ColorDialog100 As System.Windows.Forms.ColorDialog
    Friend WithEvents ColorDialog200 As System.Windows.Forms.ColorDialog
    ''' <summary>
    ''' Assigning a new Image does not dispose the previous one. Code that repeatedly replaces a
    ''' bitmap it created must dispose the old bitmap to release its GDI resources.
    ''' </summary>
    Friend WithEvents _previewBox As System.Windows.Forms.PictureBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button19 As System.Windows.Forms.Button
    Friend WithEvents ListBox13 As System.Windows.Forms.ListBox
    Friend WithEvents Button23 As System.Windows.Forms.Button
    Friend WithEvents Timer12 As System.Windows.Forms.Timer
    Friend WithEvents Timer26 As System.Windows.Forms.Timer
    ''' <summary>
    ''' SelectedPath is meaningful only after ShowDialog returns OK. File names should be appended
    ''' with Path.Combine rather than plain concatenation, because a drive root already ends in a
    ''' separator.
    ''' </summary>
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents Timer130 As System.Windows.Forms.Timer
    Friend WithEvents GroupBox21 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox14 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox13 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox12 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox11 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox10 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox9 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox22 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox23 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Value must stay within Minimum and Maximum, otherwise setting it throws ArgumentException.
    ''' Ranges should therefore be set before values.
    ''' </summary>
    Friend WithEvents TrackBar1 As System.Windows.Forms.TrackBar
    Friend WithEvents TrackBar3 As System.Windows.Forms.TrackBar
    Friend WithEvents TrackBar2 As System.Windows.Forms.TrackBar
    Friend WithEvents CheckBox15 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox17 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox16 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox18 As System.Windows.Forms.CheckBox
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents CheckBox20 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox19 As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Value must fall between MinDate and MaxDate. It also carries a time of day even when only
    ''' the date is displayed, so two pickers compare by time as well unless their .Date parts are
    ''' compared.
    ''' </summary>
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents DateTimePicker5 As System.Windows.Forms.DateTimePicker
    Friend WithEvents DateTimePicker6 As System.Windows.Forms.DateTimePicker
    Friend WithEvents DateTimePicker3 As System.Windows.Forms.DateTimePicker
    Friend WithEvents DateTimePicker4 As System.Windows.Forms.DateTimePicker
    Friend WithEvents DateTimePicker2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents DateTimePicker9 As System.Windows.Forms.DateTimePicker
    Friend WithEvents DateTimePicker8 As System.Windows.Forms.DateTimePicker
    Friend WithEvents DateTimePicker7 As System.Windows.Forms.DateTimePicker
    Friend WithEvents GroupBox24 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton7 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents TrackBar4 As System.Windows.Forms.TrackBar
    Friend WithEvents ToolStripButton9 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton10 As System.Windows.Forms.ToolStripButton
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents _actionButton As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents ToolStripButton5 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton12 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton13 As System.Windows.Forms.ToolStripButton
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox12 As System.Windows.Forms.GroupBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents PathTextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents RadioButton6 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton5 As System.Windows.Forms.RadioButton
    Friend WithEvents ComboBox11 As System.Windows.Forms.ComboBox
    Friend WithEvents RadioButton8 As System.Windows.Forms.RadioButton
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Timer9 As System.Windows.Forms.Timer
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents DateTimeMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CheckBox5 As System.Windows.Forms.CheckBox
    Friend WithEvents Button13 As System.Windows.Forms.Button
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents CheckBox6 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox20 As System.Windows.Forms.GroupBox
    Friend WithEvents DateTimePicker10 As System.Windows.Forms.DateTimePicker
    Friend WithEvents RadioButton10 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton9 As System.Windows.Forms.RadioButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ProgressBar2 As System.Windows.Forms.ProgressBar
    ''' <summary>
    ''' SplitterDistance must leave each panel at least its minimum size, otherwise setting it
    ''' throws. Child controls belong to Panel1 or Panel2, not to the container itself.
    ''' </summary>
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents GroupBox25 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox26 As System.Windows.Forms.GroupBox
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown5 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown4 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown3 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents GroupBox27 As System.Windows.Forms.GroupBox
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown6 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown7 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label45 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown8 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label46 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown9 As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupBox28 As System.Windows.Forms.GroupBox
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents LedOpenFileMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GroupBox29 As System.Windows.Forms.GroupBox
    Friend WithEvents TrackBar6 As System.Windows.Forms.TrackBar
    Friend WithEvents Label50 As System.Windows.Forms.Label
    Friend WithEvents CheckBox7 As System.Windows.Forms.CheckBox
    Friend WithEvents ToolStripButton11 As System.Windows.Forms.ToolStripButton
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents CheckBox8 As System.Windows.Forms.CheckBox
    Friend WithEvents Timer10 As System.Windows.Forms.Timer
    Friend WithEvents ToolStripButton3 As System.Windows.Forms.ToolStripButton
    Friend WithEvents Timer11 As System.Windows.Forms.Timer
    Friend WithEvents Timer27 As System.Windows.Forms.Timer
    ''' <summary>
    ''' Every added image is stored at this list's ImageSize and ColorDepth, so a larger bitmap is
    ''' rescaled when added rather than kept at its own size.
    ''' </summary>
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents AddProgramMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveFileDialog2 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents OpenFileDialog5 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Timer120 As System.Windows.Forms.Timer
    Friend WithEvents ExternalMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents NewPageMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents Button68 As System.Windows.Forms.Button
    Friend WithEvents Button67 As System.Windows.Forms.Button
    Friend WithEvents ComboBox6 As System.Windows.Forms.ComboBox
    Friend WithEvents OpenFileDialog6 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Button12 As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog7 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents LanguageMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PersianMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button14 As System.Windows.Forms.Button
    Friend WithEvents SaveFileDialog3 As System.Windows.Forms.SaveFileDialog

    ''' <summary>
    ''' Starts as Color.Empty. That value compares unequal to Color.FromArgb(0, 0, 0, 0) even though
    ''' both have the same ARGB value, because Color equality also checks how the color was created.
    ''' Use ToArgb to compare by value.
    ''' </summary>
    Private CurrentPixel As Color
    ''' <summary>
    ''' Single holds whole numbers exactly only up to 16,777,216. Past that point adding 1 can leave
    ''' the value unchanged, so counters kept here stay reliable only below that bound.
    ''' </summary>
    Private _frameIndex, _scaleValue As Single
    Private _ratioA, _ratioB As Single
    Private _optionFlagA, _optionFlagB As Boolean
    Private _colorA As Color
    ''' <summary>
    ''' Byte holds 0 to 255. With VB's default overflow checking, storing 256 (for example 255 plus
    ''' 1) throws OverflowException instead of wrapping to 0.
    ''' </summary>
    Private _byteValueA, _byteValueB, _byteValueC As Byte
    Private _colorB As Color
    Private _byteValueD, _byteValueE, _byteValueF As Byte
    ''' <summary>
    ''' Stays Nothing until ReDim allocates it, and reading Length before then throws
    ''' NullReferenceException. ReDim without Preserve discards all existing elements.
    ''' </summary>
    Private _cellShortsA() As Short
    Private _cellFlagSet As Boolean
    Private _cellShortValue As Short
    Private ColumnOffset, _blockRow2, _blockColumn As Short
    Private _blockRow, _sampleIndex As Short
    ''' <summary>
    ''' A jagged array, indexed as _colorRows(row)(column). ReDim _colorRows(3) creates four row
    ''' slots that are all Nothing, and each row must be allocated separately. Rows may therefore
    ''' differ in length, so bounds must be checked per row.
    ''' </summary>
    Private _colorRows()() As Color
    Private _gridShortValueA, _writeOffset, _gridShortValueB As Short
    Private _gridFlag As Boolean
    Private _gridByteValue As Byte
    Private _gridBoolValue As Boolean
    Private _gridShortValueC As Short
    Private _intervalLevel As Byte
    Private _frameIndex2 As Short
    Private _frameCount As Short
    ''' <summary>
    ''' Integer holds up to 2,147,483,647, far more than the Short fields nearby. Copying one of
    ''' these values into a Short throws once the value passes 32,767.
    ''' </summary>
    Private _cursorRow, _cursorCol As Integer
    Private _pendingFrames As Integer
    Private _pendingEndRow, _pendingEndCol As Integer
    Private _pendingCount As Integer
    Private _fileIndex As Short
    Private _animationMode As Byte
    Private _frameCount2 As Short
    Private _hasLoadedImage As Boolean
    Private _loadModeA, _loadModeB As Byte
    Private _pageState As Byte
    Private _pageShortValue As Short
    Private _pageIntValue As Integer
    Private _pageFlag As Boolean
    Private _fontFlagA, _fontFlagB As Boolean
    Private _fontIntA, _fontIntB As Integer
    Private _intValueA, _intValueB As Integer
    Private _useAlternateSource As Boolean
    Private _currentMark As Short
    Private _currentStep As Short
    Private _autoFill As Boolean
    ''' <summary>
    ''' A FileStream keeps its operating-system file handle open until Close or Dispose is called.
    ''' While this field holds an open stream, the file may stay locked against other writers.
    ''' Buffered writes reach the disk only on Flush or Close.
    ''' </summary>
    Private _outputStream As FileStream
    ''' <summary>
    ''' Mouse coordinates arrive as Integer. Storing them in these Short fields converts with
    ''' overflow checking, so a position of 40000 would throw rather than truncate.
    ''' </summary>
    Private _stepValue, _grabOffsetX, _grabOffsetY As Short
    Private _isDirty, _dragging As Boolean
    Private _cursorReset As Boolean
    Private _stateFlag As Boolean
    Private _shortValueA, _shortValueB As Short
    Private _packetByte As Byte
    Private _channelId As Byte
    Private _fileName As String
    ''' <summary>
    ''' Read may return fewer bytes than were requested and returns 0 at end of file. Any loop
    ''' reading this stream must use the returned count, not the buffer size.
    ''' </summary>
    Private _sourceStream As FileStream
    Private _bytesSent As Integer
    Private _packetShortA, _packetShortB As Short
    Private _phase As Byte
    ''' <summary>
    ''' Declared Long to match FileStream.Length. The Integer counter _bytesSent can only follow it
    ''' up to 2,147,483,647 bytes.
    ''' </summary>
    Private _packetLength As Long
    Private _flagEnabled As Boolean
    Private _blockLow As Byte
    Private _blockMid As Byte
    Private _blockHigh As Byte
    Private _ackCounter As Short
    Private _transferShortA As Short
    Private _transferByteA, _transferByteB As Byte
    Private _transferByteC As Byte
    ''' <summary>
    ''' Long matches FileStream.Position. Assigning a saved value back to Position moves the next
    ''' Read or Write to that offset.
    ''' </summary>
    Private _streamPosition As Long
    Private _headerOffset, _headerShort As Short
    Private _currentIndex As Short
    Private _frameByteA As Byte, _sizeClass As Byte
    Private _frameShortValue As Short
    Private _panelFlag As Boolean
    Private _lastGroup2 As Byte
    Private _currentPage As Short
    Private _suppressUpdate As Boolean
    Private _currentPage2 As Byte
    ''' <summary>
    ''' At class level, Dim declares a Private field, so these and the later Dim fields have the
    ''' same access as the Private ones around them.
    ''' </summary>
    Dim _dragFlagA, _dragFlagB, _dragFlagC, _dragFlagD As Boolean
    Private _dragValueA, _dragValueB, _dragValueC, _dragValueD As Short
    Private _dragStartGridX, _dragStartGridY, _lastDragX, _lastDragY As Short
    Private _isResizing, _resizeFlagB, _resizeFlagC As Boolean
    Private _cursorZone As Byte
    ''' <summary>
    ''' Cursor is a reference type, so this field keeps a reference to a cursor object. It stays
    ''' Nothing until something assigns it, so code restoring it must handle Nothing.
    ''' </summary>
    Private _savedCursor As Cursor
    Private _dragLockedA, _columnLocked, _isPanning As Boolean
    Private _canUndo, _canRedo, _borderLocked, _gridLocked As Boolean
    ''' <summary>
    ''' ExactSpelling makes the runtime look up the entry point only under the name BitBlt, with no
    ''' A or W suffix. CharSet has no effect here because no parameter is a string. With
    ''' SetLastError on, Marshal.GetLastWin32Error reports the cause when the call returns False.
    ''' Device-context handles taken with Graphics.GetHdc must be given back with ReleaseHdc before
    ''' the Graphics is used again.
    ''' </summary>
    <DllImport("GDI32.DLL", EntryPoint:="BitBlt", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Private Shared Function BitBlt(ByVal hdcDest As IntPtr, ByVal nXDest As Integer, ByVal nYDest As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hdcSrc As IntPtr, ByVal nXSrc As Integer, ByVal nYSrc As Integer, ByVal dwRop As Integer) As Boolean
    End Function
    Private _treeNodeValue As Short
    Private _treeShortValue As Short
    Private _cellLocked, _boardLocked As Boolean
    ''' <summary>
    ''' Image sizes are Integer in System.Drawing. Storing a width or height above 32,767 in these
    ''' Short fields throws OverflowException.
    ''' </summary>
    Dim _expectedWidth As Short
    Dim _expectedHeight As Short
    Dim _frameTotal As Integer
    Dim _slotTotal As Integer
    Dim _frameShortA As Short, _frameShortB As Short
    Private _fileIndex2 As Short
    ''' <summary>
    ''' Starts as Nothing. VB's = operator and Len treat Nothing as equal to "", but calling .Length
    ''' on it throws NullReferenceException.
    ''' </summary>
    Dim work As String
    Private _panelShortA As Short
    Private _panelShortB As Short
    Private _frameIndex3 As Short
    Dim _isComplete As Boolean
    Dim _panelStateFlag As Boolean
    Private _renderByte, _renderMode As Byte
    Dim _finished As Boolean
    Dim _markerPosition As Short
    Private _isCancelled As Boolean
    Private _timerFlag As Boolean
    ''' <summary>
    ''' As a Byte, this counter can reach 255 at most. Under default overflow checking, the next
    ''' increment throws, so it must be reset before that point.
    ''' </summary>
    Private _tickCounter As Byte
    Private _tickTotal As Integer
    Private _tickShort As Short
    Dim _randomFlag As Boolean
End Class
