' Plays the game's sound effects and reads and writes INI settings through the Windows profile
' API. Each effect builds a path under the current directory's wav folder and hands it to
' PlaySound. PlaySound lets a sound of equal or higher priority cut in, and drops lower ones until
' a 450 ms window ends. Alien march beeps cycle through a fixed tone list.
Imports System
Imports System.Runtime.InteropServices

Module SpaceInvadersSounds

	Declare Function GetPrivateProfileString Lib "Kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Short, ByVal lpFileName As String) As Integer
	Declare Function WritePrivateProfileSection Lib "kernel32.dll" Alias "WritePrivateProfileSectionA" (ByVal lpAppName As String, ByVal lpString As String, ByVal lpFileName As String) As Long
	Declare Function WritePrivateProfileString Lib "kernel32.dll" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Long
	Public passage_tanker As Boolean
	Public best_score As Single
	Private currentPriority As Integer
	Private plays As Integer

	Public Sub TirLaser()
		Dim path As String = CurDir & "\wav\tir.wav"
		PlaySound(path, 1)
	End Sub

	Public Sub Explosion()
		Dim path As String = CurDir & "\wav\explosion.wav"
		PlaySound(path, 2)
	End Sub

	Public Function LitDansFichierIni(ByVal Section As String, ByVal Cle As String, ByVal Fichier As String, Optional ByVal ValeurParDefaut As String = "") As String
		Dim Stemp As String

		Stemp = Space(255)
		GetPrivateProfileString(Section, Cle, ValeurParDefaut, Stemp, Len(Stemp), Fichier)
		' Keeps only the text before the first null character that the API writes after the value.
		Return Microsoft.VisualBasic.Left(Stemp, InStr(Stemp, Chr(0)) - 1)
	End Function

	Public Function SetSection(ByVal File As String, ByVal Section As String, ByVal Valeur As String) As Boolean
		Return WritePrivateProfileSection(Section, Valeur, File) <> 0
	End Function

	Public Function writeini(ByVal Section As String, ByVal cle As String, ByVal Valeur As String, ByVal File As String) As Boolean
		Return WritePrivateProfileString(Section, cle, Valeur, File) <> 0
	End Function


	Private AlienNotes() As Integer = {600, 650, 700, 750}
	Private AlienIndex As Integer = 0

	Public Sub AlienMarche()
		Console.Beep(AlienNotes(AlienIndex), 100)
		' Mod wraps the index, so the tones go 600, 650, 700, 750 and then back to 600.
		AlienIndex = (AlienIndex + 1) Mod AlienNotes.Length
	End Sub

	Public Sub arrivee_tanker()
		Dim path As String = CurDir & "\wav\tanker.wav"
		PlaySound(path, 3)
	End Sub

	Async Sub PlaySound(ByVal path As String, ByVal priority As Integer)
		' While an explosion (2) is playing, a laser shot (1) is dropped, but a tanker (3) cuts
		' in.
		If priority < currentPriority
			Return
		End If

		My.Computer.Audio.Stop()
		My.Computer.Audio.Play(path)
		currentPriority = priority
		plays += 1
		' Snapshot of the play count. Only the latest play still matches it after the delay, so
		' only that play lowers the priority back to 1.
		Dim mine = plays
		'wait for about 450 ms
		Await Task.Delay(450)
		'release the lock
		If mine = plays Then currentPriority = 1

	End Sub
End Module
