' Extends WebClient so that its requests carry the uploader's user agent, default Windows
' credentials, a proxy choice read from the registry and a set timeout. It also adds a PUT upload
' that pushes a file through a ThrottledStream in fixed-size chunks. The setters store values in
' fields, and the upload reads them when it builds its request. While the upload loop runs it
' updates the progress, speed and cancel fields, which callers poll through the getters. The
' result comes back as a four-element string array, and a failure also leaves its message and
' exception in the last-error fields.
Imports System.Net, System.Reflection, System.IO

Public Class ADUWebClient : Inherits WebClient
	Private _Username As String = "Unknown"
	Private _Realm As String = "eu"
	Private _TimeoutMS As Integer = 180000
	Private _ContentType As String = "application/text"
	Private _Referer As String = String.Empty

	Private _Progress As Integer = 0
	Private _CurrentSpeed As Double = 0
	Private _Error As String = String.Empty
	Private _ErrorException As Exception = Nothing
	Private _SW As New Stopwatch
	Private _Cancel As Boolean = False
	Private _HttpWebRequest As HttpWebRequest = Nothing

	Public Sub New()
	End Sub

	Public Sub New(ByVal TimeoutMS As Integer)
		_TimeoutMS = TimeoutMS
	End Sub

	Public Function getCurrentSpeed() As Double
		Return _CurrentSpeed
	End Function

	Public Function getProgress() As Integer
		Return _Progress
	End Function

	Public Function getLastError() As String
		Return _Error
	End Function

	Public Function getLastErrorException() As Exception
		Return _ErrorException
	End Function

	Public Sub Cancel()
		_Cancel = True
	End Sub

	Public WriteOnly Property setContentType() As String
		Set(ByVal value As String)
			_ContentType = value
		End Set
	End Property

	Public WriteOnly Property setReferer() As String
		Set(ByVal value As String)
			_Referer = value
		End Set
	End Property

	Public WriteOnly Property setTimeout() As Integer
		Set(ByVal value As Integer)
			_TimeoutMS = value
		End Set
	End Property

	Public WriteOnly Property setUsername() As String
		Set(ByVal value As String)
			_Username = value
		End Set
	End Property

	Public WriteOnly Property setRealm() As String
		Set(ByVal value As String)
			' Keeps only the text after the last dot, so "server.na" becomes "na"; a value without
			' a dot is stored unchanged.
			If value.Contains(".") Then value = value.Substring(value.LastIndexOf(".") + 1)
			_Realm = value
		End Set
	End Property

	''' <summary>
	''' The inherited WebClient methods call this for every request they make. Expect100Continue is
	''' process-wide, so the body is sent without waiting for a 100 Continue reply.
	''' </summary>
	Protected Overrides Function GetWebRequest(ByVal address As System.Uri) As System.Net.WebRequest
		System.Net.ServicePointManager.Expect100Continue = False
		''' Custom WebRequest
		Dim request As HttpWebRequest = MyBase.GetWebRequest(address)
		request.UserAgent = "ADU " & Assembly.GetExecutingAssembly().GetName().Version.ToString
		request.KeepAlive = False
		request.UseDefaultCredentials = True
		request.Credentials = CredentialCache.DefaultCredentials
		request.ServicePoint.ConnectionLimit = 5

		If CBool(cRegistry.MyITGet("DisableSystemProxy")) Then
			request.Proxy = Nothing
		Else
			request.Proxy.Credentials = CredentialCache.DefaultCredentials
		End If
		request.Timeout = _TimeoutMS
		Return request
	End Function

	''' <summary>
	''' Upload File with passed Speed using throttling
	''' </summary>
	Public Function UploadThrottledFile(ByVal oRow As DataRow) As String()

		' Returns {status, message, HTTP code, speed}. Success gives "0", the trimmed reply and
		' KB/s; failure gives "1", the error text or "Cancelled", and 0. The HTTP code stays 0
		' unless a response was read. Both cancel flags are cleared so that an earlier cancel does
		' not end this upload.
		ActiveDossierUploader.bCancel = False
		_Cancel = False
		Dim iHttpStatusCode As Integer = 0, oSW As New Stopwatch
		'''Set .Net Options to upload PUT Methode 
		System.Net.ServicePointManager.Expect100Continue = False
		Dim oFileInfo As New FileInfo(oRow("File").ToString)
		''' Custom WebRequest to track upload progress
		Dim PutUrl As Uri = ActiveDossierUploader.GetURLByType(oRow, _Username, _Realm)
		' The base factory is called directly, so the GetWebRequest override is bypassed; its
		' options are set again here, with a fixed 520000 ms timeout in place of _TimeoutMS.
		Dim request As HttpWebRequest = MyBase.GetWebRequest(PutUrl)
		With request
			.UserAgent = "ADU " & Assembly.GetExecutingAssembly().GetName().Version.ToString
			.Referer = _Referer
			.ContentType = _ContentType
			.KeepAlive = False
			.Timeout = 520000
			.Method = "PUT"
			.ContentLength = oFileInfo.Length
			.UseDefaultCredentials = True
			.Credentials = CredentialCache.DefaultCredentials
			If CBool(cRegistry.MyITGet("DisableSystemProxy")) Then
				.Proxy = Nothing
			Else
				.Proxy.Credentials = CredentialCache.DefaultCredentials
			End If
		End With

		'''Get Actual Speed, increase command interval by every Speed
		Dim aiSpeed As Integer() = ActiveDossierUploader.getSpeed(oFileInfo)
		' aiSpeed(1) is both the FileStream buffer size and the chunk size read on each pass;
		' aiSpeed(0) goes to ThrottledStream to pace the writes.
		Dim oFileStream As FileStream = Nothing
		Try
			oFileStream = New FileStream(oFileInfo.FullName, FileMode.Open, FileAccess.Read, FileShare.Read, aiSpeed(1))
		Catch ex As Exception
			_Error = "Error while reading File Stream" & ex.Message
			_ErrorException = ex
			If Not request Is Nothing Then request = Nothing
			If Not oFileStream Is Nothing Then oFileStream.Close()
			Return New String() {1, _Error, iHttpStatusCode, 0}
		End Try
		Dim requestStream As ThrottledStream = Nothing
		Try
			requestStream = New ThrottledStream(request.GetRequestStream(), aiSpeed(0))
		Catch ex As Exception
			_Error = "Error while creating Throttling " & ex.Message
			_ErrorException = ex
			If Not request Is Nothing Then request = Nothing
			If Not oFileStream Is Nothing Then oFileStream.Close()

			Return New String() {1, _Error, iHttpStatusCode, 0}
		End Try

		Dim bBuffer(aiSpeed(1) - 1) As Byte
		Dim lngBytesRead As Long = 0

		''' Start Stopwatch to calculate current speed. 
		oSW.Start()
		_Progress = 0
		' The first chunk is read before the loop, so each pass writes the chunk it already holds
		' and then fetches the next one; an empty file skips the loop entirely.
		Dim iReadCount = oFileStream.Read(bBuffer, 0, aiSpeed(1))
		''' Upload file until all data has been processed
		Try
			While iReadCount > 0
				''' Evaluate current Progress
				_Progress = (CInt((lngBytesRead / oFileInfo.Length) * 100))
				''' Calculate current Speed
				_CurrentSpeed = (lngBytesRead / oSW.Elapsed.TotalSeconds) / 1024
				''' Write Buffer to Stream
				requestStream.Write(bBuffer, 0, iReadCount)
				''' Get next Packet
				iReadCount = oFileStream.Read(bBuffer, 0, aiSpeed(1))
				' Bytes read run one chunk ahead of bytes written: 1000 bytes in 400-byte chunks
				' give progress 0, 40 and 80 over the three passes, then 100 after the loop.
				lngBytesRead += iReadCount
				''' Cancel Upload when set
				If _Cancel Then
					' Cancel takes effect only between chunks; Application.DoEvents is what lets a
					' UI handler set _Cancel while this loop runs on the UI thread.
					If Not requestStream Is Nothing Then
						''' Abort request
						request.Abort()
						If Not request Is Nothing Then
							''' Set request to Nothing
							request = Nothing
						End If
						If Not oFileStream Is Nothing Then
							oFileStream.Close()
						End If
						If Not requestStream Is Nothing Then
							requestStream.Close()
						End If
						Return New String() {1, "Cancelled", iHttpStatusCode, 0}
					End If
				End If
				''' Give WinForm an update
				Application.DoEvents()
			End While

			''' All data is processed
			_Progress = 100
		Catch ex As Exception
			_Error = "Error while uploading data to jalvaVex " & ex.Message
			_ErrorException = ex
			If Not request Is Nothing Then request = Nothing
			If Not oFileStream Is Nothing Then oFileStream.Close()

			Return New String() {1, _Error, iHttpStatusCode, 0}
		End Try
		''' Protect if current Speed is under 1 kb/s
		If _CurrentSpeed < 1 Then
			' Fallback when the last in-loop figure is under 1 KB/s, such as a one-chunk file
			' where it stays 0; it divides the whole file length by total elapsed seconds, then by
			' 1024.
			_CurrentSpeed = (oFileInfo.Length / oSW.Elapsed.TotalSeconds) / 1024
		End If
		oSW.Stop()
		Dim sServerResponse As String = String.Empty
		Try
			' The response is read only after the whole body is written. A non-success status
			' makes GetResponse throw a WebException, which is reported below with code 0.
			Using response As HttpWebResponse = DirectCast(request.GetResponse(), HttpWebResponse)
				iHttpStatusCode = response.StatusCode
				Using reader As StreamReader = New StreamReader(response.GetResponseStream())
					sServerResponse = reader.ReadToEnd().Trim()
				End Using
			End Using
		Catch ex As Exception
			_Error = "Error while uploading data to jalvaVex " & ex.Message
			_ErrorException = ex
			If Not request Is Nothing Then request = Nothing
			If Not oFileStream Is Nothing Then oFileStream.Close()
			Return New String() {1, _Error, iHttpStatusCode, 0}
		End Try
		If Not request Is Nothing Then request = Nothing
		If Not oFileStream Is Nothing Then oFileStream.Close()
		Return New String() {0, sServerResponse.Trim(), iHttpStatusCode, _CurrentSpeed}

	End Function
End Class
