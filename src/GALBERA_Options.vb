' Holds the program's settings as public fields with built-in defaults and keeps them in a text
' file beside the executable. The constructor takes the default map size and then calls Load, so
' any value found in the file replaces the default. Save rewrites the whole file as a [Settings]
' header followed by one "Name = value" line per setting. Load reads those lines back by name,
' ignoring case. Both find the file through ConfigFile.
Imports System.IO

Public Class GALBERA_Options

#Region "Enumerations"

    ''' <summary>
    ''' Enum settings are saved as numbers, so member order fixes what each saved number means;
    ''' inserting a member would shift the later ones.
    ''' </summary>
    Public Enum eWAASState
		eWAASState_Default
		eWAASState_Enable
		eWAASState_Disable
	End Enum

    ''' <summary>
    ''' Disabled is 0, File 1, TCP 2, FileKML 3, Satellite 4 and Placeholder 5, and these are the
    ''' numbers the ExportType key stores.
    ''' </summary>
    Public Enum eExportType
		eExportType_Disabled
		eExportType_File
		eExportType_TCP
		eExportType_FileKML
		eExportType_Satellite
		eExportType_Placeholder
	End Enum

    Public Enum eExportPeriod
		eExportPeriod_Distance
		eExportPeriod_Time
		eExportPeriod_Manual
	End Enum

#End Region


#Region "Data Members"

	''' <summary>
	''' These defaults stay in effect when the settings file is missing or lacks the matching key.
	''' </summary>
	Public penuExportType As eExportType = eExportType.eExportType_Disabled

	Public psExportIP As String = "10.96.10.168"
	Public pnExportPort As Integer = 9100
	Public psExportIPID As String = "GALBERA"

	Public pbExportLog As Boolean = False

    Public pbExportKMLSatelliteInformation As Boolean = False

	Public pnComPort As Integer = 1
	Public pnMapZoomLevel As Integer = 5
	Public pbolShowGPSData As Boolean = True
	Public pbolAutoMap As Boolean = False
	Public pnLongitudeFactor As Integer = -1
	''' <summary>
	''' The spelling "BuadRate" is used both in this field and in the file key, so renaming only one
	''' of them would stop the value from loading.
	''' </summary>
	Public pnBuadRate As Long = 4800
	Public peParity As Integer = 0
	Public peStop As Integer = 0
	Public pnByteSize As Integer = 8
	Public pnNumberOfChannels As Integer = 12
	''' <summary>
	''' The constructor's arguments overwrite these two defaults before Load runs.
	''' </summary>
	Public pnMapWidth As Integer = 240
	Public pnMapHeight As Integer = 154
	Public pnSpeedUnits As Integer = 0
	Public pnAltitudeUnits As Integer = 0
	Public pnTotalWaitTime As Long = 5000
	Public penuWAAS As eWAASState = eWAASState.eWAASState_Default
	Public pnDefaultView As Integer = 0


    Public penuExportPeriod As eExportPeriod = eExportPeriod.eExportPeriod_Distance
    ''' <summary>
    ''' The spellings "Perion" and "Logitude" also appear in the saved key names, so Save and Load
    ''' must change together.
    ''' </summary>
    Public pdExportPerionLogitude As Double = 0.0001
    Public pdExportPerionLatitude As Double = 0.0001
    ''' <summary>
    ''' tmrExport_Tick uses this as the minimum number of seconds between exports.
    ''' </summary>
    Public pdExportPeriodSeconds As Double = 10
    ''' <summary>
    ''' Has no default, so it stays Nothing until Load reads the key.
    ''' </summary>
    Public psExportPeriodMarker As String

    Public pbExportManualPromptMarker As Boolean = True

#End Region


#Region "Methods"

    Public Sub New(ByVal i_nDefaultMapWidth As Integer, ByVal i_nDefaultMapHeight As Integer)

		' The map size is set before Load, so a saved MapWidth or MapHeight wins over these
		' arguments.
		pnMapWidth = i_nDefaultMapWidth
		pnMapHeight = i_nDefaultMapHeight

		Load()

	End Sub

	Public Sub Save()

		' Determine whether the file exists
		Dim loFile As String = ConfigFile()
		' An existing file is deleted and written again in full, so any key not written below is
		' lost from the file.
		If File.Exists(loFile) Then

			' Clear the read-only attribute
			Dim info As FileInfo = New FileInfo(loFile)
			' The read-only flag is cleared first because FileInfo.Delete fails on a read-only
			' file.
			If (info.Attributes And FileAttributes.ReadOnly) > 0 Then
				' Subtraction removes just this flag, since the check above showed it is set.
				info.Attributes = info.Attributes - FileAttributes.ReadOnly
			End If

			' Delete the file
			info.Delete()

		End If

		' Create a new stream to write to the file
		Dim loWriter As TextWriter = New StreamWriter(loFile)

		' Values are joined with "&", so enums and numbers become their numeric text in the
		' current culture, and Booleans become "True" or "False", which Load's conversions accept.
		loWriter.WriteLine("[Settings]")
		loWriter.WriteLine("ExportType = " & penuExportType)
		loWriter.WriteLine("ExportIP = " & psExportIP)
		loWriter.WriteLine("ExportPort = " & pnExportPort)
		loWriter.WriteLine("ExportIPID = " & psExportIPID)
		loWriter.WriteLine("ComPort = " & pnComPort)
		loWriter.WriteLine("BuadRate = " & pnBuadRate)
		loWriter.WriteLine("Parity = " & peParity)
		loWriter.WriteLine("Stop = " & peStop)
		loWriter.WriteLine("ByteSize = " & pnByteSize)
		loWriter.WriteLine("MapZoomLevel = " & pnMapZoomLevel)
		loWriter.WriteLine("ShowGPSData = " & pbolShowGPSData)
		loWriter.WriteLine("AutoMap = " & pbolAutoMap)
		loWriter.WriteLine("LongitudeFactor = " & pnLongitudeFactor)
		loWriter.WriteLine("TotalWaitTime = " & pnTotalWaitTime)
		loWriter.WriteLine("WAAS = " & penuWAAS)
		loWriter.WriteLine("NumberOfChannels = " & pnNumberOfChannels)
		loWriter.WriteLine("MapWidth = " & pnMapWidth)
		loWriter.WriteLine("MapHeight = " & pnMapHeight)
		loWriter.WriteLine("SpeedUnits = " & pnSpeedUnits)
		loWriter.WriteLine("DefaultView = " & pnDefaultView)
		loWriter.WriteLine("AltitudeUnits = " & pnAltitudeUnits)
		loWriter.WriteLine("ExportPeriod = " & penuExportPeriod)
		loWriter.WriteLine("ExportPerionLogitude = " & pdExportPerionLogitude)
		loWriter.WriteLine("ExportPerionLatitude = " & pdExportPerionLatitude)
		loWriter.WriteLine("ExportPeriodSeconds = " & pdExportPeriodSeconds)
		loWriter.WriteLine("ExportPeriodMarker = " & psExportPeriodMarker)
		loWriter.WriteLine("ExportManualPromptMarker = " & pbExportManualPromptMarker)
		loWriter.WriteLine("ExportLog = " & pbExportLog)
        loWriter.WriteLine("ExportKMLSatelliteInformation = " & pbExportKMLSatelliteInformation)

		' Closing flushes the writer's buffered text to the file; until then the file may be
		' incomplete.
		loWriter.Close()

	End Sub

	Public Sub Load()

		Dim loTextReader As TextReader
		Dim lsLine As String
		Dim loFile As String = ConfigFile()

		' With no file, every field keeps its default or constructor value.
		If File.Exists(loFile) = False Then
			Exit Sub
		End If

		loTextReader = File.OpenText(loFile)

		' Read the first line from the file
		lsLine = loTextReader.ReadLine()

		' Now loop through each line until the end of the file
		Do Until lsLine Is Nothing
			If lsLine <> "" Then

				' The line is split at the first "=" only, so a value containing "=", such as a
				' marker, is kept whole.
				Dim loToks() As String = Split(lsLine, "=", 2)
				' Names are trimmed and upper-cased, so "exporttype=1" and "ExportType = 1" both
				' match. A line without "=", such as "[Settings]", matches no name, so its missing
				' second part is never read.
				Dim lsName As String = loToks(0).Trim().ToUpper()

				If lsName = "ExportType".ToUpper Then
					' Numbers are converted with CLng and then narrowed into the enum or Integer
					' field. Keys such as Parity assign the trimmed string directly and rely on
					' implicit conversion.
					penuExportType = CLng(loToks(1).Trim())
				ElseIf lsName = "ExportIP".ToUpper Then
					psExportIP = loToks(1).Trim()
				ElseIf lsName = "ExportPort".ToUpper Then
					pnExportPort = CLng(loToks(1).Trim())
				ElseIf lsName = "ExportIPID".ToUpper Then
					psExportIPID = loToks(1).Trim()
				ElseIf lsName = "ComPort".ToUpper Then
					pnComPort = CLng(loToks(1).Trim())
				ElseIf lsName = "MapZoomLevel".ToUpper Then
					pnMapZoomLevel = CLng(loToks(1).Trim())
				ElseIf lsName = "ShowGPSData".ToUpper Then
					' The implicit string-to-Boolean conversion accepts the "True" and "False"
					' text that Save writes.
					pbolShowGPSData = loToks(1).Trim()
				ElseIf lsName = "AutoMap".ToUpper Then
					pbolAutoMap = loToks(1).Trim()
				ElseIf lsName = "LongitudeFactor".ToUpper Then
					pnLongitudeFactor = CLng(loToks(1).Trim())
				ElseIf lsName = "BuadRate".ToUpper Then
					pnBuadRate = loToks(1).Trim()
				ElseIf lsName = "TotalWaitTime".ToUpper Then
					pnTotalWaitTime = loToks(1).Trim()
				ElseIf lsName = "WAAS".ToUpper Then
					penuWAAS = CLng(loToks(1).Trim())
				ElseIf lsName = "Parity".ToUpper Then
					peParity = loToks(1).Trim()
				ElseIf lsName = "Stop".ToUpper Then
					peStop = loToks(1).Trim()
				ElseIf lsName = "ByteSize".ToUpper Then
					pnByteSize = loToks(1).Trim()
				ElseIf lsName = "NumberOfChannels".ToUpper Then
					pnNumberOfChannels = loToks(1).Trim()
				ElseIf lsName = "MapWidth".ToUpper Then
					pnMapWidth = loToks(1).Trim()
				ElseIf lsName = "MapHeight".ToUpper Then
					pnMapHeight = loToks(1).Trim()
				ElseIf lsName = "SpeedUnits".ToUpper Then
					pnSpeedUnits = loToks(1).Trim()
				ElseIf lsName = "DefaultView".ToUpper Then
					pnDefaultView = loToks(1).Trim()
				ElseIf lsName = "AltitudeUnits".ToUpper Then
					pnAltitudeUnits = loToks(1).Trim()
				ElseIf lsName = "ExportPeriod".ToUpper() Then
					penuExportPeriod = CInt(loToks(1).Trim())
				ElseIf lsName = "ExportPerionLogitude".ToUpper() Then
					' CDbl parses with the current culture, the same culture Save used to write
					' the value.
					pdExportPerionLogitude = CDbl(loToks(1).Trim())
				ElseIf lsName = "ExportPerionLatitude".ToUpper() Then
					pdExportPerionLatitude = CDbl(loToks(1).Trim())
				ElseIf lsName = "ExportPeriodSeconds".ToUpper() Then
					pdExportPeriodSeconds = CDbl(loToks(1).Trim())
				ElseIf lsName = "ExportPeriodMarker".ToUpper() Then
					psExportPeriodMarker = loToks(1).Trim()
				ElseIf lsName = "ExportManualPromptMarker".ToUpper() Then
					pbExportManualPromptMarker = CBool(loToks(1).Trim())
				ElseIf lsName = "ExportLog".ToUpper() Then
					pbExportLog = CBool(loToks(1).Trim())
                ElseIf lsName = "ExportKMLSatelliteInformation".ToUpper Then
                    ' Unknown names fall through every branch and are ignored; when a name appears
                    ' twice, the later line wins.
                    pbExportKMLSatelliteInformation = CBool(loToks(1).Trim())
				End If

			End If

			' Read the next line
			lsLine = loTextReader.ReadLine()

		Loop

		' Close the stream
		loTextReader.Close()

	End Sub

    Public Function ConfigFile() As String

        ' The settings file is GALBERA.txt in the executable's directory. A backslash is added only
        ' if the assembly's directory lacks a trailing one.
        Dim lsPath As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
        ' For example, a directory "\App" becomes "\App\GALBERA.txt". Save and Load both call
        ' this, so they always use the same file.
        If (lsPath.Substring(lsPath.Length - 1, 1) <> "\") Then
            lsPath = lsPath & "\"
        End If
        lsPath = lsPath & "GALBERA.txt"

        Return lsPath

    End Function

#End Region


End Class
