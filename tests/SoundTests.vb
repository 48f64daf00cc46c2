Imports System.Reflection
Imports Xunit
Imports space_invaders2

Public Class SoundTests
	''' <summary>
	''' Reads a private shared field by reflection to inspect the sound state.
	''' </summary>
	Function Held(name As String)
		Return GetType(SpaceInvadersSounds).GetField(name, BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
	End Function

	<Fact>
	Public Sub DropsLowerPriority()
		Explosion()
		TirLaser()
		' TirLaser must not lower the priority 2 left by Explosion.
		Assert.Equal(2, Held("currentPriority"))
		Task.Delay(400).Wait()
		arrivee_tanker()
		Task.Delay(400).Wait()
		Assert.Equal(3, Held("currentPriority"))
		Task.Delay(3000).Wait()
		Assert.Equal(1, Held("currentPriority"))
	End Sub

	<Fact>
	Public Sub MarchesToTheNextNote()
		For i = 1 To 4
			Dim before = Held("AlienIndex")
			AlienMarche()
			' AlienIndex is expected to wrap modulo 4, so 3 goes back to 0.
			Assert.Equal((before + 1) Mod 4, Held("AlienIndex"))
		Next
	End Sub
End Class
