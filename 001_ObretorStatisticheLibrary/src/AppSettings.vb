' Keeps three period settings, each an InfoPeriodo, and stores them as XML in
' statistiche.config.xml in the application's working directory. Load must come first. It migrates
' an older statistiche.config when one exists, writes a default file through Save when the XML
' file is missing, then fills this instance from the file's text. Save serializes the whole
' instance back to the file. Migration reads the old values by XPath into the three properties and
' saves them, keeping a .bkp copy of the old file.
Imports Obretor.Net.Tools.SDK.Core
Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports System.Xml
Imports System.Xml.Serialization

''' <summary>
''' The root name matches the /AppSettings prefix of the XPaths that the migration reads.
''' </summary>
<XmlRoot(ElementName:="AppSettings")> _
Public Class AppSettings
	<XmlElement(ElementName:="PeriodoPra")> _
	Public Property PeriodoPra() As InfoPeriodo
		Get
			Return m_PeriodoPra
		End Get
		Set(ByVal value As InfoPeriodo)
			m_PeriodoPra = value
		End Set
	End Property
	''' <summary>
	''' Starts as a fresh InfoPeriodo, so the With blocks in the migration and a first Save have an
	''' object to work on.
	''' </summary>
	Private m_PeriodoPra As InfoPeriodo = New InfoPeriodo

	<XmlElement(ElementName:="PeriodoEsp")> _
	Public Property PeriodoEsp() As InfoPeriodo
		Get
			Return m_PeriodoEsp
		End Get
		Set(ByVal value As InfoPeriodo)
			m_PeriodoEsp = value
		End Set
	End Property
	Private m_PeriodoEsp As InfoPeriodo = New InfoPeriodo

	<XmlElement(ElementName:="PeriodoBig")> _
	Public Property PeriodoBig() As InfoPeriodo
		Get
			Return m_PeriodoBig
		End Get
		Set(ByVal value As InfoPeriodo)
			m_PeriodoBig = value
		End Set
	End Property
	Private m_PeriodoBig As InfoPeriodo = New InfoPeriodo


	''' <summary>
	''' Fields start empty or 0, so the default file that Load writes on a first run holds empty
	''' strings and NumeroPeriodi 0. The migration instead falls back to 12 when the old file lacks
	''' that element.
	''' </summary>
	Public Class InfoPeriodo
		<XmlElement("ElaboraSu")> _
		Public Property ElaboraSu() As String
			Get
				Return m_ElaboraSu
			End Get
			Set(ByVal value As String)
				m_ElaboraSu = value
			End Set
		End Property
		Private m_ElaboraSu As String = String.Empty

		<XmlElement("Periodo")> _
		Public Property Periodo() As String
			Get
				Return m_Periodo
			End Get
			Set(ByVal value As String)
				m_Periodo = value
			End Set
		End Property
		Private m_Periodo As String = String.Empty

		<XmlElement("DataInizio")> _
		Public Property DataInizio() As String
			Get
				Return m_DataInizio
			End Get
			Set(ByVal value As String)
				m_DataInizio = value
			End Set
		End Property
		Private m_DataInizio As String = String.Empty

		<XmlElement("NumeroPeriodi")> _
		Public Property NumeroPeriodi() As Integer
			Get
				Return m_NumeroPeriodi
			End Get
			Set(ByVal value As Integer)
				m_NumeroPeriodi = value
			End Set
		End Property
		Private m_NumeroPeriodi As Integer = 0
	End Class


	' Retrieve the name of the configuration file
	<XmlIgnore()> _
	Private ReadOnly Property BackupFullFilePath() As String
		Get
			Return PathsUtils.CombineWinPath(MyApp.AppWorkingDirectory, "statistiche.config.bkp")
		End Get
	End Property

	<XmlIgnore()> _
	Private ReadOnly Property OldFullFilePath() As String
		Get
			Return PathsUtils.CombineWinPath(MyApp.AppWorkingDirectory, "statistiche.config")
		End Get
	End Property

	' Retrieve the name of the configuration file
	<XmlIgnore()> _
	Private ReadOnly Property FullFilePath() As String
		Get
			Return PathsUtils.CombineWinPath(MyApp.AppWorkingDirectory, "statistiche.config.xml")
		End Get
	End Property

	''' <summary>
	''' When both files exist, the current one wins and the old one is deleted. Otherwise the old
	''' file is copied to the .bkp name, which throws if that backup already exists, then renamed
	''' and read. Any exception returns False, and Load ignores the result, so a file still under
	''' the old name is tried again on the next Load.
	''' </summary>
	Private Function MigrateFileFromV1VersionToCurrentVersion() As Boolean
		Try
			'Elimino file OLD se trovo quello corrente e quello vecchino
			If File.Exists(OldFullFilePath) AndAlso File.Exists(FullFilePath) Then
				File.Delete(OldFullFilePath)
			Else
				'Copio il vecchio file
				File.Copy(OldFullFilePath, BackupFullFilePath)

				File.Move(OldFullFilePath, FullFilePath)
				Dim xmlDocStatistiche As XmlDocument = New XmlDocument()
				xmlDocStatistiche.Load(FullFilePath)

				With PeriodoPra
					.ElaboraSu = getXmlTagValue(xmlDocStatistiche, "/AppSettings/PeriodoPra/ElaboraSu", String.Empty)
					.Periodo = getXmlTagValue(xmlDocStatistiche, "/AppSettings/PeriodoPra/Periodo", String.Empty)
					.DataInizio = getXmlTagValue(xmlDocStatistiche, "/AppSettings/PeriodoPra/DataInizio", String.Empty)
					' CInt throws on text that is not a number, including an empty element. By
					' then the file has already been renamed, so the Catch returns False with the
					' values only partly set.
					.NumeroPeriodi = CInt(getXmlTagValue(xmlDocStatistiche, "/AppSettings/PeriodoPra/NumeroPeriodi", "12"))
				End With
				With PeriodoEsp
					.ElaboraSu = getXmlTagValue(xmlDocStatistiche, "/AppSettings/PeriodoEsp/ElaboraSu", String.Empty)
					.Periodo = getXmlTagValue(xmlDocStatistiche, "/AppSettings/PeriodoEsp/Periodo", String.Empty)
					.DataInizio = getXmlTagValue(xmlDocStatistiche, "/AppSettings/PeriodoEsp/DataInizio", String.Empty)
					.NumeroPeriodi = CInt(getXmlTagValue(xmlDocStatistiche, "/AppSettings/PeriodoEsp/NumeroPeriodi", "12"))
				End With
				With PeriodoBig
					.ElaboraSu = getXmlTagValue(xmlDocStatistiche, "/AppSettings/PeriodoBig/ElaboraSu", String.Empty)
					.Periodo = getXmlTagValue(xmlDocStatistiche, "/AppSettings/PeriodoBig/Periodo", String.Empty)
					.DataInizio = getXmlTagValue(xmlDocStatistiche, "/AppSettings/PeriodoBig/DataInizio", String.Empty)
					.NumeroPeriodi = CInt(getXmlTagValue(xmlDocStatistiche, "/AppSettings/PeriodoBig/NumeroPeriodi", "12"))
				End With

				' Rewrites the renamed file in the serializer's own layout, replacing the old one.
				Save()
			End If

			File.Delete(OldFullFilePath)

			Return True
		Catch ex As Exception
			Return False
		End Try
  End Function

	Public Function Load() As Boolean
		Try
			If File.Exists(OldFullFilePath) Then
				' The result is not checked, so a failed migration still lets Load go on with
				' whatever current file exists.
				MigrateFileFromV1VersionToCurrentVersion()
			End If

			' On a first run Save writes the defaults, so the read below finds a file; if that
			' write fails, Load returns False.
			If Not File.Exists(FullFilePath) Then
				If Not Save() Then
					Return False
				End If
			End If
			' Any read or parse failure lands in the Catch and returns False, without the message
			' box that Save shows.
			Dim fileContent As String = File.ReadAllText(FullFilePath)
   
      ObjectsUtils.LoadInstanceFromXML(fileContent, Me)
			Return True
		Catch ex As Exception
			Return False
		End Try
	End Function

	Public Function Save() As Boolean
		Try
			Dim fileContent As String = ObjectsUtils.ConvertToXML(Me)
			' Encoding.UTF8 writes a byte-order mark ahead of the XML, and an existing file is
			' overwritten.
			File.WriteAllText(FullFilePath, fileContent, System.Text.Encoding.UTF8)
			Return True
		Catch ex As Exception
			' Shows the full exception text as well as returning False, so a failing Save called
			' from Load or from the migration also shows this box.
			MessageBox.Show(ex.ToString(), "", MessageBoxButtons.OK, MessageBoxIcon.Error)
			Return False
		End Try
	End Function

	''' <summary>
	''' Returns the default only when the path selects no node; an element that is present but empty
	''' gives an empty string, which overrides the default. A node that is not an element makes the
	''' CType throw.
	''' </summary>
	Private Function getXmlTagValue(ByVal xmlDoc As XmlDocument, ByVal xPath As String, ByVal defaultValue As String) As String
		Dim xn As XmlElement = CType(xmlDoc.SelectSingleNode(xPath), XmlElement)
		If (xn Is Nothing) Then
			Return defaultValue
		Else
			Return xn.InnerText
		End If
	End Function

End Class
