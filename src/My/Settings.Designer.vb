Namespace My
    
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "10.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase
        
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()),MySettings)
        
#Region "My.Settings Auto-Save Functionality"
#If _MyType = "WindowsForms" Then
    Private Shared addedHandler As Boolean

    Private Shared addedHandlerLockObject As New Object

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Private Shared Sub AutoSaveSettings(ByVal sender As Global.System.Object, ByVal e As Global.System.EventArgs)
        If My.Application.SaveMySettingsOnExit Then
            My.Settings.Save()
        End If
    End Sub
#End If
#End Region
        
        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                
#If _MyType = "WindowsForms" Then
               If Not addedHandler Then
                    SyncLock addedHandlerLockObject
                        If Not addedHandler Then
                            AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                            addedHandler = True
                        End If
                    End SyncLock
                End If
#End If
                Return defaultInstance
            End Get
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("User Added")>  _
        Public Property UserAddChapterName() As String
            Get
                Return CType(Me("UserAddChapterName"),String)
            End Get
            Set
                Me("UserAddChapterName") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Chapter")>  _
        Public Property FileChapterNamePrefix() As String
            Get
                Return CType(Me("FileChapterNamePrefix"),String)
            End Get
            Set
                Me("FileChapterNamePrefix") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property AutoReadAnnotations() As Boolean
            Get
                Return CType(Me("AutoReadAnnotations"),Boolean)
            End Get
            Set
                Me("AutoReadAnnotations") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("C:\")>  _
        Public Property InitialInputDirectory() As String
            Get
                Return CType(Me("InitialInputDirectory"),String)
            End Get
            Set
                Me("InitialInputDirectory") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("C:\")>  _
        Public Property InitialOutputDirectory() As String
            Get
                Return CType(Me("InitialOutputDirectory"),String)
            End Get
            Set
                Me("InitialOutputDirectory") = value
            End Set
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("ExtractedArtwork.jpg")>  _
        Public ReadOnly Property ExtractedArtworkFilename() As String
            Get
                Return CType(Me("ExtractedArtworkFilename"),String)
            End Get
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property SessionLogFile() As Boolean
            Get
                Return CType(Me("SessionLogFile"),Boolean)
            End Get
            Set
                Me("SessionLogFile") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("C:\")>  _
        Public Property LastUsedInputDirectory() As String
            Get
                Return CType(Me("LastUsedInputDirectory"),String)
            End Get
            Set
                Me("LastUsedInputDirectory") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property TrackLastUsedInputDirectory() As Boolean
            Get
                Return CType(Me("TrackLastUsedInputDirectory"),Boolean)
            End Get
            Set
                Me("TrackLastUsedInputDirectory") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("C:\")>  _
        Public Property LastUsedOutputDirectory() As String
            Get
                Return CType(Me("LastUsedOutputDirectory"),String)
            End Get
            Set
                Me("LastUsedOutputDirectory") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property TrackLastUsedOutputDirectory() As Boolean
            Get
                Return CType(Me("TrackLastUsedOutputDirectory"),Boolean)
            End Get
            Set
                Me("TrackLastUsedOutputDirectory") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Ctrl+N")>  _
        Public Property AddChapterNowHotKey() As Global.System.Windows.Forms.Keys
            Get
                Return CType(Me("AddChapterNowHotKey"),Global.System.Windows.Forms.Keys)
            End Get
            Set
                Me("AddChapterNowHotKey") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("30")>  _
        Public Property DefaultChapterInterval() As Decimal
            Get
                Return CType(Me("DefaultChapterInterval"),Decimal)
            End Get
            Set
                Me("DefaultChapterInterval") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Interval")>  _
        Public Property IntervalChapterNamePrefix() As String
            Get
                Return CType(Me("IntervalChapterNamePrefix"),String)
            End Get
            Set
                Me("IntervalChapterNamePrefix") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property DoNotShowSizeWarning() As Boolean
            Get
                Return CType(Me("DoNotShowSizeWarning"),Boolean)
            End Get
            Set
                Me("DoNotShowSizeWarning") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property ShowSplashScreen() As Boolean
            Get
                Return CType(Me("ShowSplashScreen"),Boolean)
            End Get
            Set
                Me("ShowSplashScreen") = value
            End Set
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public ReadOnly Property UseAudioTimescaleForChapters() As Boolean
            Get
                Return CType(Me("UseAudioTimescaleForChapters"),Boolean)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("5.0")>  _
        Public ReadOnly Property DurationWarningLength() As Decimal
            Get
                Return CType(Me("DurationWarningLength"),Decimal)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("650000000")>  _
        Public ReadOnly Property MaxSamplesWarningLength() As Integer
            Get
                Return CType(Me("MaxSamplesWarningLength"),Integer)
            End Get
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Ask")>  _
        Public Property AddToiTunes() As String
            Get
                Return CType(Me("AddToiTunes"),String)
            End Get
            Set
                Me("AddToiTunes") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property AutoResizeCoverArt() As Boolean
            Get
                Return CType(Me("AutoResizeCoverArt"),Boolean)
            End Get
            Set
                Me("AutoResizeCoverArt") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("300")>  _
        Public Property CoverArtMaxSize() As Integer
            Get
                Return CType(Me("CoverArtMaxSize"),Integer)
            End Get
            Set
                Me("CoverArtMaxSize") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property AdjustForOvershoot() As Boolean
            Get
                Return CType(Me("AdjustForOvershoot"),Boolean)
            End Get
            Set
                Me("AdjustForOvershoot") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("750")>  _
        Public Property OvershootAdjustment() As Decimal
            Get
                Return CType(Me("OvershootAdjustment"),Decimal)
            End Get
            Set
                Me("OvershootAdjustment") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Black")>  _
        Public Property ChapterImageBackColor() As Global.System.Drawing.Color
            Get
                Return CType(Me("ChapterImageBackColor"),Global.System.Drawing.Color)
            End Get
            Set
                Me("ChapterImageBackColor") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property CheckForUpdates() As Boolean
            Get
                Return CType(Me("CheckForUpdates"),Boolean)
            End Get
            Set
                Me("CheckForUpdates") = value
            End Set
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://updates.example/version/version.xml")>  _
        Public ReadOnly Property VersionURL() As String
            Get
                Return CType(Me("VersionURL"),String)
            End Get
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property SaveExtractedImages() As String
            Get
                Return CType(Me("SaveExtractedImages"),String)
            End Get
            Set
                Me("SaveExtractedImages") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("300")>  _
        Public Property ChapterImageSize() As Integer
            Get
                Return CType(Me("ChapterImageSize"),Integer)
            End Get
            Set
                Me("ChapterImageSize") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("160")>  _
        Public Property ChapterDisplaySize() As Integer
            Get
                Return CType(Me("ChapterDisplaySize"),Integer)
            End Get
            Set
                Me("ChapterDisplaySize") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Ask")>  _
        Public Property FixTimescales() As String
            Get
                Return CType(Me("FixTimescales"),String)
            End Get
            Set
                Me("FixTimescales") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property ShowNoArtworkError() As Boolean
            Get
                Return CType(Me("ShowNoArtworkError"),Boolean)
            End Get
            Set
                Me("ShowNoArtworkError") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property AutobuildOnStartup() As Boolean
            Get
                Return CType(Me("AutobuildOnStartup"),Boolean)
            End Get
            Set
                Me("AutobuildOnStartup") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("3")>  _
        Public Property AACPreset() As Integer
            Get
                Return CType(Me("AACPreset"),Integer)
            End Get
            Set
                Me("AACPreset") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("3")>  _
        Public Property StereoBitRateIndex() As Integer
            Get
                Return CType(Me("StereoBitRateIndex"),Integer)
            End Get
            Set
                Me("StereoBitRateIndex") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property SampleRateIndex() As Integer
            Get
                Return CType(Me("SampleRateIndex"),Integer)
            End Get
            Set
                Me("SampleRateIndex") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property ChannelsIndex() As Integer
            Get
                Return CType(Me("ChannelsIndex"),Integer)
            End Get
            Set
                Me("ChannelsIndex") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property UseVBR() As Boolean
            Get
                Return CType(Me("UseVBR"),Boolean)
            End Get
            Set
                Me("UseVBR") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property UseHE() As Boolean
            Get
                Return CType(Me("UseHE"),Boolean)
            End Get
            Set
                Me("UseHE") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property OptimizeForVoice() As Boolean
            Get
                Return CType(Me("OptimizeForVoice"),Boolean)
            End Get
            Set
                Me("OptimizeForVoice") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Ascending")>  _
        Public Property DefaultSort() As Global.System.Windows.Forms.SortOrder
            Get
                Return CType(Me("DefaultSort"),Global.System.Windows.Forms.SortOrder)
            End Get
            Set
                Me("DefaultSort") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("<?xml version=""1.0"" encoding=""utf-16""?>"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"<ArrayOfString xmlns:xsi=""http:"& _ 
            "//www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema"">"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"  <string />"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"</ArrayOfString>")>  _
        Public Property RecentFileList() As Global.System.Collections.Specialized.StringCollection
            Get
                Return CType(Me("RecentFileList"),Global.System.Collections.Specialized.StringCollection)
            End Get
            Set
                Me("RecentFileList") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("4")>  _
        Public Property NumRecentFiles() As Integer
            Get
                Return CType(Me("NumRecentFiles"),Integer)
            End Get
            Set
                Me("NumRecentFiles") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property ForceConversion() As Boolean
            Get
                Return CType(Me("ForceConversion"),Boolean)
            End Get
            Set
                Me("ForceConversion") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("C:\")>  _
        Public Property ConversionOutputDirectory() As String
            Get
                Return CType(Me("ConversionOutputDirectory"),String)
            End Get
            Set
                Me("ConversionOutputDirectory") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property UseSourceDirectory() As Boolean
            Get
                Return CType(Me("UseSourceDirectory"),Boolean)
            End Get
            Set
                Me("UseSourceDirectory") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property UseiTunesEncoderSettings() As Boolean
            Get
                Return CType(Me("UseiTunesEncoderSettings"),Boolean)
            End Get
            Set
                Me("UseiTunesEncoderSettings") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property ExtractChaptersFromFiles() As Boolean
            Get
                Return CType(Me("ExtractChaptersFromFiles"),Boolean)
            End Get
            Set
                Me("ExtractChaptersFromFiles") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property UseLeadingZeros() As Boolean
            Get
                Return CType(Me("UseLeadingZeros"),Boolean)
            End Get
            Set
                Me("UseLeadingZeros") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Independent")>  _
        Public Property ChapterNamingStyle() As String
            Get
                Return CType(Me("ChapterNamingStyle"),String)
            End Get
            Set
                Me("ChapterNamingStyle") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property OverDriveChapterHandling() As Boolean
            Get
                Return CType(Me("OverDriveChapterHandling"),Boolean)
            End Get
            Set
                Me("OverDriveChapterHandling") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property KeepiTunesOpenAfterConversion() As Boolean
            Get
                Return CType(Me("KeepiTunesOpenAfterConversion"),Boolean)
            End Get
            Set
                Me("KeepiTunesOpenAfterConversion") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property UseOverdrive() As Boolean
            Get
                Return CType(Me("UseOverdrive"),Boolean)
            End Get
            Set
                Me("UseOverdrive") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property UseAudible() As Boolean
            Get
                Return CType(Me("UseAudible"),Boolean)
            End Get
            Set
                Me("UseAudible") = value
            End Set
        End Property
    End Class
End Namespace

Namespace My
    
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Module MySettingsProperty
        
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>  _
        Friend ReadOnly Property Settings() As My.MySettings
            Get
                Return My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
