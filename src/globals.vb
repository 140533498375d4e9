''' <summary>
''' Holds shared constants that identify the plugin: its name, a fixed GUID and several version
''' values.
''' </summary>
Module Globals
    Public Const mVersion As Double = 1
    Public Const mAuthor As String = "Jane Doe - Example Software LLC."
    Public Const PluginName As String = "GalbeDex"
    Public Const PGUID As String = "A1DBFCE5-055B-47A9-87A1-C50167C11536"
    ''' <summary>
    ''' The dotted version strings are kept apart from the numeric mVersion, and ScriptVersion
    ''' carries its own number.
    ''' </summary>
    Public Const curVersion As String = "1.0.0.3"
    Public Const ScriptVersion As String = "1.0.0.2"


End Module
