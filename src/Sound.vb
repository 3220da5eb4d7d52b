' Plays wave sound through PlaySound in CoreDll, either from a file name or from bytes read out of
' a stream into a pinned buffer. In every playback method, m_fileName being Nothing selects the
' byte path. Shared methods read and set the wave output volume, and keep one saved level for
' PushVolume and PopVolume. Setting fName switches an instance to file playback and drops its
' bytes.
Imports System
Imports System.Runtime.InteropServices
Imports System.IO

Public Class Sound

	'______________________________________________
	<DllImport("coredll", EntryPoint:="waveOutGetVolume", SetLastError:=False)> _
	 Public Shared Function waveOutGetVolume(ByVal hMod As IntPtr, ByRef lVolume As Integer) As Integer
	End Function

	''' <summary>
	''' Bit values passed to PlaySound, combined with Or.
	''' </summary>
	Private Enum Flags As Integer
		SND_SYNC = &H0      ' play synchronously (default)
		SND_ASYNC = &H1     ' play asynchronously
		SND_NODEFAULT = &H2 ' silence (!default) if sound not found
		SND_MEMORY = &H4    ' pszSound points to a memory file
		SND_LOOP = &H8      ' loop the sound until next sndPlaySound
		SND_NOSTOP = &H10   ' don't stop any currently playing sound

		SND_PURGE = &H40    ' Purge non-static events for task
		SND_APPLICATION = &H80  ' look for application specific association

		SND_NOWAIT = &H2000 ' don't wait if the driver is busy

		SND_ALIAS = &H10000 ' name is a registry alias
		SND_ALIAS_ID = &H110000     ' alias is a predefined ID

		SND_FILENAME = &H20000  ' name is file name 
		SND_RESOURCE = &H40004  ' name is resource name or atom
	End Enum
	'-------------------------------------------------------------
	Public Shared Function PlayName(ByVal filename As String) As Integer
		' SND_ASYNC makes this return at once while the sound plays. SND_NOSTOP keeps a sound that
		' is already playing from being cut off.
		PlayName = WCE_PlaySound(filename, IntPtr.Zero, Flags.SND_FILENAME Or Flags.SND_ASYNC Or Flags.SND_NOSTOP)
	End Function
	'-------------------------------------------------------------
	Public Shared Function PlayNameNoStop(ByVal filename As String) As Integer
		' Without SND_ASYNC, the call returns only when playback is done.
		PlayNameNoStop = WCE_PlaySound(filename, IntPtr.Zero, Flags.SND_FILENAME Or Flags.SND_NOSTOP)
	End Function
	'________________________________________________________
	Public Function Play() As Integer
		If (Me.m_fileName IsNot Nothing) Then
			Play = WCE_PlaySound(Me.m_fileName, IntPtr.Zero, Flags.SND_FILENAME Or Flags.SND_ASYNC Or Flags.SND_NOSTOP)
		Else
			Play = WCE_PlaySoundBytes(Me.m_soundBytes, IntPtr.Zero, Flags.SND_MEMORY Or Flags.SND_ASYNC Or Flags.SND_NOSTOP)
		End If
	End Function
	'--------------------------------
	Public Function PlayNoStop() As Integer
		If (Me.m_fileName IsNot Nothing) Then
			PlayNoStop = WCE_PlaySound(Me.m_fileName, IntPtr.Zero, Flags.SND_FILENAME Or Flags.SND_NOSTOP)
		Else
			PlayNoStop = WCE_PlaySoundBytes(Me.m_soundBytes, IntPtr.Zero, Flags.SND_MEMORY Or Flags.SND_NOSTOP)
		End If
	End Function
	'--------------------------------------------------
	Public Function QuePlay() As Integer
		' Uses the same flags as PlayNoStop: it plays synchronously and does not cut off a sound
		' already playing.
		If (Me.m_fileName IsNot Nothing) Then
			QuePlay = WCE_PlaySound(Me.m_fileName, IntPtr.Zero, Flags.SND_FILENAME Or Flags.SND_NOSTOP)
		Else
			QuePlay = WCE_PlaySoundBytes(Me.m_soundBytes, IntPtr.Zero, Flags.SND_MEMORY Or Flags.SND_NOSTOP)
		End If
	End Function
	'__________________________________________
	Public Sub StopPlay()
		If (Me.m_fileName IsNot Nothing) Then
			' Passing Nothing with SND_PURGE stops whatever is playing.
			WCE_PlaySound(Nothing, IntPtr.Zero, Flags.SND_FILENAME Or Flags.SND_ASYNC Or Flags.SND_PURGE)
		Else
			WCE_PlaySoundBytes(Nothing, IntPtr.Zero, Flags.SND_MEMORY Or Flags.SND_ASYNC Or Flags.SND_PURGE)
		End If
	End Sub

	'------------------------------
	Public Sub New(ByVal fileName As String)
		Me.m_fileName = fileName
	End Sub
	'__________________________________
	Public Sub New(ByVal stream As Stream)
		Me.m_soundBytes = New Byte(stream.Length) {}
		' Read may return fewer bytes than asked, so it is called until the stream is read.
		Dim intRead As Integer = 0
		Dim intLast As Integer
		Do
			intLast = stream.Read(Me.m_soundBytes, intRead, stream.Length - intRead)
			intRead += intLast
		Loop While intLast > 0 And intRead < stream.Length
		' Asynchronous playback reads the bytes after PlaySound returns, so they are pinned
		' where the garbage collector cannot move them until this object is collected.
		Me.m_pinnedBytes = GCHandle.Alloc(Me.m_soundBytes, GCHandleType.Pinned)
		' A Nothing name sends Play, PlayNoStop, QuePlay and StopPlay to the byte overload.
		Me.m_fileName = Nothing
	End Sub
	'_________________________
	Private Shared _pushedVolume As Integer = 0
	Public Shared Sub PushVolume(ByVal newVolume As Integer)
		Sound._pushedVolume = GetVolume()
		SetVolume(newVolume)
	End Sub
	Public Shared Sub PushVolumePercent(ByVal newPercent As Integer)
		PushVolume(DetermineVolFromPercent(newPercent))
	End Sub
	Public Shared Sub PopVolume()
		SetVolume(Sound._pushedVolume)
	End Sub
	'__________________________________
	Public Shared Function SetVolume(ByVal newVolume As Integer) As Integer
		Dim Vol As String
		' The hex value is repeated into both 16-bit halves so the high and low words, which are
		' the two channels for waveOutSetVolume, are equal. Padding is needed only on the low
		' half. For example, &H1A gives "1A" + "001A" = &H1A001A.
		Vol = Hex(newVolume) + Hex(newVolume).PadLeft(4, "0"c)
		newVolume = Int32.Parse(Vol, Globalization.NumberStyles.HexNumber)
		SetVolume = waveOutSetVolume(IntPtr.Zero, newVolume)
	End Function
	Public Shared Function SetVolumePercent(ByVal newPercent As Integer) As Integer
		SetVolumePercent = SetVolume(DetermineVolFromPercent(newPercent))
	End Function
	Public Shared Function DetermineVolFromPercent(ByVal percent As Integer) As Integer
		' This scales 0 to 100 onto 0 to 65535. For example, 50 gives 32767.5, which converts to
		' the Integer 32768.
		DetermineVolFromPercent = (65535.0 * percent) / 100.0
	End Function
	Public Shared Function GetVolume() As Integer
		Dim value As Integer = 0
		waveOutGetVolume(IntPtr.Zero, value)
		' Only the low word is kept, which is one channel's level, so the result lines up with
		' SetVolume's input range.
		value = value And &HFFFF
		GetVolume = value
	End Function
	Public Declare Function WCE_PlaySound Lib "CoreDll.dll" _
	 Alias "PlaySound" (<MarshalAs(UnmanagedType.LPStr)> ByVal szSound As String, ByVal hMod As IntPtr, _
	 ByVal flags As Integer) As Integer
	Public Declare Function WCE_PlaySoundBytes Lib "CoreDll.dll" _
	 Alias "PlaySound" (ByVal szSound As Byte(), ByVal hMod As IntPtr, _
	 ByVal flags As Integer) As Integer
	Private Declare Function waveOutSetVolume Lib "CoreDll.dll" (ByVal hMod As IntPtr, ByVal dwVolume As Integer) As Integer
	Private m_soundBytes As Byte()
	Private m_pinnedBytes As GCHandle
	Private m_fileName As String
	Public Property fName() As String
		Get
			fName = Me.m_fileName
		End Get
		Set(ByVal Value As String)
			Me.m_fileName = Value
			' Dropping the bytes leaves m_fileName as the only source. Setting Nothing here would
			' send playback to the byte path with no bytes.
			Me.m_soundBytes = Nothing
		End Set
	End Property
	Protected Overrides Sub Finalize()
		' The pin is released only here, so a stream-built buffer stays fixed in memory for the
		' object's whole lifetime.
		If Me.m_pinnedBytes.IsAllocated Then Me.m_pinnedBytes.Free()
		MyBase.Finalize()
	End Sub
End Class
