<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MetadataHelper
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ArtLabel As System.Windows.Forms.Label
    Friend WithEvents ArtResultLabel As System.Windows.Forms.Label
    Friend WithEvents MetadataSearchResultsLabel As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents SearchProgressCircle As ProgressCircle
    Friend WithEvents LineControl1 As LineControl
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents LineControl10 As LineControl
    Friend WithEvents LineControl11 As LineControl
    Friend WithEvents LineControl9 As LineControl
    Friend WithEvents LineControl8 As LineControl
    Friend WithEvents LineControl7 As LineControl
    Friend WithEvents LineControl6 As LineControl
    Friend WithEvents LineControl5 As LineControl
    Friend WithEvents LineControl4 As LineControl
    Friend WithEvents LineControl3 As LineControl
    Friend WithEvents LineControl2 As LineControl
    Friend WithEvents GroupBoxEX1 As Dotnetrix.Controls.GroupBoxEX
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents DiscMTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DiscNTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TrackMTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TrackNTextBox As System.Windows.Forms.TextBox
    Friend WithEvents GroupBoxEX2 As Dotnetrix.Controls.GroupBoxEX
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents DiscNResultTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DiscMResultTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TrackNResultTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TrackMResultTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TrackDiscCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents TrackDiscLabel As System.Windows.Forms.Label
    Friend WithEvents LineControl12 As LineControl
    Friend WithEvents ShowFullTextButton As System.Windows.Forms.Button
    Friend WithEvents CancelSearchButton As System.Windows.Forms.Button
    ''' <summary>
    ''' A HelpProvider adds help properties to the controls it is given, and that help is shown when
    ''' the user presses F1 on them.
    ''' </summary>
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider

    ''' <summary>
    ''' Each record is a NameValueCollection, which can hold several values under one key. The
    ''' indexer and Get return those values joined by commas, and key lookup ignores case by
    ''' default. The list is created empty along with the form.
    ''' </summary>
    Public AllMetadataRecords As New List(Of Specialized.NameValueCollection)
    ''' <summary>
    ''' Starts empty. A NameValueCollection lookup on a missing key returns Nothing instead of
    ''' throwing, so a result read from here needs a Nothing check before use.
    ''' </summary>
    Public GenreTranslator As New Collections.Specialized.NameValueCollection
    ''' <summary>
    ''' Also starts empty, with the same Nothing-on-missing-key behaviour as GenreTranslator.
    ''' Insertion order is kept, and AllKeys and index access return keys in the order they were
    ''' added.
    ''' </summary>
    Public GenrePriorityOrder As New Collections.Specialized.NameValueCollection
    ''' <summary>
    ''' Starts at 1, while AllMetadataRecords is indexed from 0. Anything pairing the two must allow
    ''' for that offset, or it will skip the first record or run one past the end.
    ''' </summary>
    Public CurrentRecordDisplayed As Integer = 1
    ''' <summary>
    ''' Initialised to an empty string rather than Nothing, so string members can be called on it
    ''' without a null check.
    ''' </summary>
    Public MyImageURL As String = ""
    ''' <summary>
    ''' These flags are public, so any code holding a reference to the form can read or set them.
    ''' Each new instance of the form starts with all of them False.
    ''' </summary>
    Public ArtWorkChanged As Boolean = False
    Public MetadataChanged As Boolean = False
    Public ProgramChangedAllCheckBox As Boolean = False
    Public ProgramChangedIndividualCheckBoxes As Boolean = False
    ''' <summary>
    ''' The duration is held as text, not as a TimeSpan or a number, so it must be parsed before any
    ''' comparison or arithmetic.
    ''' </summary>
    Public CurrentAudiobookDuration As String = ""

    ''' <summary>
    ''' Field initializers above run before this body, so the lists and collections already exist
    ''' when InitializeComponent runs. Every WithEvents control field stays Nothing until
    ''' InitializeComponent has created it.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes the base Form dispose run even if disposing the component
        ' container throws.
        Try
            ' disposing is True when Dispose is called from code and False when the finalizer
            ' calls it. Managed components are released only in the first case, because during
            ' finalization they may already have been collected. components is checked for Nothing
            ' because it is never assigned in this file.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Form's own Dispose releases the window handle and disposes child controls, so it
            ' must run on every call, whatever happened above.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
