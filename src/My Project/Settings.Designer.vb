Option Strict On
Option Explicit On

Namespace My

    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "17.0.0.0"),
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Public Property ColourBackgroundColour() As Global.System.Drawing.Color
            Get
                Return CType(Me("ColourBackgroundColour"), Global.System.Drawing.Color)
            End Get
            Set
                Me("ColourBackgroundColour") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Public Property ColourGroundStationTimeoutColour() As Global.System.Drawing.Color
            Get
                Return CType(Me("ColourGroundStationTimeoutColour"), Global.System.Drawing.Color)
            End Get
            Set
                Me("ColourGroundStationTimeoutColour") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Public Property ColourHomeSquitterColour() As Global.System.Drawing.Color
            Get
                Return CType(Me("ColourHomeSquitterColour"), Global.System.Drawing.Color)
            End Get
            Set
                Me("ColourHomeSquitterColour") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Public Property ColourLineColour() As Global.System.Drawing.Color
            Get
                Return CType(Me("ColourLineColour"), Global.System.Drawing.Color)
            End Get
            Set
                Me("ColourLineColour") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Public Property ColourSelectedColour() As Global.System.Drawing.Color
            Get
                Return CType(Me("ColourSelectedColour"), Global.System.Drawing.Color)
            End Get
            Set
                Me("ColourSelectedColour") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Public Property ColourTextColour() As Global.System.Drawing.Color
            Get
                Return CType(Me("ColourTextColour"), Global.System.Drawing.Color)
            End Get
            Set
                Me("ColourTextColour") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property DataGridColumnWidths() As String
            Get
                Return CType(Me("DataGridColumnWidths"), String)
            End Get
            Set
                Me("DataGridColumnWidths") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property DataGridDisplayDateAndTime() As Boolean
            Get
                Return CType(Me("DataGridDisplayDateAndTime"), Boolean)
            End Get
            Set
                Me("DataGridDisplayDateAndTime") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property DataGridDisplayDateColumns() As Boolean
            Get
                Return CType(Me("DataGridDisplayDateColumns"), Boolean)
            End Get
            Set
                Me("DataGridDisplayDateColumns") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property DataGridDisplayDayAndTime() As Boolean
            Get
                Return CType(Me("DataGridDisplayDayAndTime"), Boolean)
            End Get
            Set
                Me("DataGridDisplayDayAndTime") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property DataGridDisplayTime() As Boolean
            Get
                Return CType(Me("DataGridDisplayTime"), Boolean)
            End Get
            Set
                Me("DataGridDisplayTime") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Public Property DataGridFont() As Global.System.Drawing.Font
            Get
                Return CType(Me("DataGridFont"), Global.System.Drawing.Font)
            End Get
            Set
                Me("DataGridFont") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property DisplayDataGridFormat() As String
            Get
                Return CType(Me("DisplayDataGridFormat"), String)
            End Get
            Set
                Me("DisplayDataGridFormat") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property DisplayFullGroundStationNames() As Boolean
            Get
                Return CType(Me("DisplayFullGroundStationNames"), Boolean)
            End Get
            Set
                Me("DisplayFullGroundStationNames") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property GroundStationTimeout() As Integer
            Get
                Return CType(Me("GroundStationTimeout"), Integer)
            End Get
            Set
                Me("GroundStationTimeout") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property HFDLActiveFrequenciesDatabaseFilename() As String
            Get
                Return CType(Me("HFDLActiveFrequenciesDatabaseFilename"), String)
            End Get
            Set
                Me("HFDLActiveFrequenciesDatabaseFilename") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property HFDLSystemTableFilename() As String
            Get
                Return CType(Me("HFDLSystemTableFilename"), String)
            End Get
            Set
                Me("HFDLSystemTableFilename") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property HomeSquitterTimeout() As Integer
            Get
                Return CType(Me("HomeSquitterTimeout"), Integer)
            End Get
            Set
                Me("HomeSquitterTimeout") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property InputPortNumber() As Integer
            Get
                Return CType(Me("InputPortNumber"), Integer)
            End Get
            Set
                Me("InputPortNumber") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property MainFormSettings() As String
            Get
                Return CType(Me("MainFormSettings"), String)
            End Get
            Set
                Me("MainFormSettings") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property OptionsColoursFontsFormSettings() As String
            Get
                Return CType(Me("OptionsColoursFontsFormSettings"), String)
            End Get
            Set
                Me("OptionsColoursFontsFormSettings") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property OptionsFileAndFoldersDatabasesFormSettings() As String
            Get
                Return CType(Me("OptionsFileAndFoldersDatabasesFormSettings"), String)
            End Get
            Set
                Me("OptionsFileAndFoldersDatabasesFormSettings") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property OptionsFileAndFoldersOthersFormSettings() As String
            Get
                Return CType(Me("OptionsFileAndFoldersOthersFormSettings"), String)
            End Get
            Set
                Me("OptionsFileAndFoldersOthersFormSettings") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property OptionsLogFilesFormSettings() As String
            Get
                Return CType(Me("OptionsLogFilesFormSettings"), String)
            End Get
            Set
                Me("OptionsLogFilesFormSettings") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property OptionsMiscellaneousSettingsFormSettings() As String
            Get
                Return CType(Me("OptionsMiscellaneousSettingsFormSettings"), String)
            End Get
            Set
                Me("OptionsMiscellaneousSettingsFormSettings") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property PromptOnExit() As Boolean
            Get
                Return CType(Me("PromptOnExit"), Boolean)
            End Get
            Set
                Me("PromptOnExit") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property SaveDatabaseOnExit() As Boolean
            Get
                Return CType(Me("SaveDatabaseOnExit"), Boolean)
            End Get
            Set
                Me("SaveDatabaseOnExit") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property StatisticsFormSettings() As String
            Get
                Return CType(Me("StatisticsFormSettings"), String)
            End Get
            Set
                Me("StatisticsFormSettings") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property WriteToLogOutputFolderName() As String
            Get
                Return CType(Me("WriteToLogOutputFolderName"), String)
            End Get
            Set
                Me("WriteToLogOutputFolderName") = Value
            End Set
        End Property
    End Class
End Namespace

Namespace My

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>
        Friend ReadOnly Property Settings() As Global.HFDLActiveFrequencies.My.MySettings
            Get
                Return Global.HFDLActiveFrequencies.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
