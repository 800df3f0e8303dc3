Imports Dotnetrix.Controls
Imports System.Runtime.InteropServices

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class OptionsDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes MyBase.Dispose run even if disposing the component container
        ' throws, so the form's own window and base resources are still released.
        Try
            ' disposing is True only for an explicit Dispose call. When it is False, on the
            ' finalizer path, managed objects such as the container are skipped because they may
            ' already be finalized. components stays Nothing when the form holds no
            ' designer-registered components, and the IsNot check guards that case.
            If disposing AndAlso components IsNot Nothing Then
                ' Disposing the container disposes every component registered in it with a single
                ' call, so dialogs and providers held in fields here need no separate cleanup.
                components.Dispose()
            End If
        Finally
            ' Base disposal comes last, after the components this form owns have been released.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ChannelsComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents iTunesVersionLabel As System.Windows.Forms.Label
    Friend WithEvents SettingsLabel As System.Windows.Forms.Label
    Friend WithEvents NotesLabel As System.Windows.Forms.Label
    Friend WithEvents SettingsErrorLabel As System.Windows.Forms.Label
    Friend WithEvents NotesGroupBoxEX As Dotnetrix.Controls.GroupBoxEX
    Friend WithEvents CurrentSettingsGroupBoxEX As Dotnetrix.Controls.GroupBoxEX
    Friend WithEvents AACEncoderSettingsGroupBoxEX As Dotnetrix.Controls.GroupBoxEX
    Friend WithEvents HENotesLabel As System.Windows.Forms.Label
    Friend WithEvents DefaultSortGroupBoxEX As Dotnetrix.Controls.GroupBoxEX
    Friend WithEvents DoNotSortRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents SortDescendingRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents SortAscendingRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents RecentProjectsLabel As System.Windows.Forms.Label
    ''' <summary>
    ''' As with the other NumericUpDown fields, Value here is a Decimal bounded by the control's
    ''' range, so a count taken from it needs converting before use.
    ''' </summary>
    Friend WithEvents MRUListNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents AdvancedOptionsGroupBoxEX As Dotnetrix.Controls.GroupBoxEX
    Friend WithEvents ForceConversionCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBoxEX7 As Dotnetrix.Controls.GroupBoxEX
    Friend WithEvents GroupBoxEX8 As Dotnetrix.Controls.GroupBoxEX
    ''' <summary>
    ''' Buttons are declared WithEvents like the other controls, so their Click handlers bind
    ''' through Handles clauses in the partial class.
    ''' </summary>
    Friend WithEvents ClearMRUButton As System.Windows.Forms.Button
    Friend WithEvents GroupBoxEX9 As Dotnetrix.Controls.GroupBoxEX
    Friend WithEvents BrowseConvertDirButton As System.Windows.Forms.Button
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents UseSourceDirCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ConvertDirTextBox As System.Windows.Forms.TextBox
    Friend WithEvents UseiTunesEncoderSettingsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBoxEX10 As Dotnetrix.Controls.GroupBoxEX
    Friend WithEvents LeadingZerosCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents OutlineRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents CombinedRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents IndependentRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBoxEX11 As Dotnetrix.Controls.GroupBoxEX
    Friend WithEvents ExtractFromFilesCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBoxEX12 As Dotnetrix.Controls.GroupBoxEX
    Friend WithEvents OverDriveCheckBox As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' The Value of this NumericUpDown is also a bounded Decimal. Setting it outside Minimum or
    ''' Maximum raises an exception.
    ''' </summary>
    Friend WithEvents MaxResultsRecordsNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents AudibleCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ODChapSpecialHandlingCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents KeepiTunesOpenAfterConvCheckBox As System.Windows.Forms.CheckBox

#Region " Private Variables "

    ''' <summary>
    ''' Declared As Object, these three fields start as Nothing, which can be told apart from a
    ''' stored index of 0. Comparing them to an integer index relies on late-bound conversion at run
    ''' time.
    ''' </summary>
    Private CurrentBitrateIndex As Object
    Private CurrentSampleRateIndex As Object
    Private CurrentChannelsIndex As Object
    ''' <summary>
    ''' A Boolean field defaults to False until it is assigned.
    ''' </summary>
    Private CurrentUseHEChecked As Boolean
    ''' <summary>
    ''' ValidateSettings also starts False, so any check that depends on it stays off until code
    ''' sets it.
    ''' </summary>
    Private ValidateSettings As Boolean
#End Region

End Class
