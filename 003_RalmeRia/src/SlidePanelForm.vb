' Docks a panel at the left screen edge that slides fully into view when the pointer enters it or
' any of its direct child controls, and back out leaving a 40-pixel strip when the pointer leaves.
' Mouse handlers only set isOpen (a move is pending) and Dire (1 opens, 0 closes), and
' SlideTimer_Tick carries out the pending move. The buttons start Auto2Real or OldAuto.
Imports JalneVel
Partial Class SlidePanelForm
Private isOpen As Boolean = false
Private Dire As Integer =1
Private Sub SlidePanelForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
	Dim screenBounds As Rectangle = Screen.PrimaryScreen.Bounds
	Me.Top = CInt((screenBounds.Height - Me.Height) / 2)
	' Moving onto a child control raises the form's MouseLeave, so each direct child re-requests
	' opening to keep the panel out while hovered.
	For Each Button As Control In Me.Controls
		Dim sf As EventHandler = Sub(s As Object, args As EventArgs)
				RequestShow()
				End Sub
		AddHandler Button.MouseEnter, sf
	Next
	
End Sub
Private Sub RequestShow()
	isOpen = true
	Dire = 1
End Sub

Private Sub SlidePanelForm_MouseEnter(Sender As Object,e As EventArgs) Handles MyBase.MouseEnter
	
	isOpen = True
	Dire = 1
End Sub

Private Sub SlidePanelForm_MouseLeave(sender As Object,e As EventArgs) Handles MyBase.MouseLeave
	isOpen = True
	Dire = 0
End Sub

''' <summary>
''' Each loop runs to completion within one tick, so the form jumps rather than animates. With Width
''' 200, closing from -10 steps to -160, and opening steps back to -10.
''' </summary>
Private Sub SlideTimer_Tick(sender As Object, e As EventArgs) Handles SlideTimer.Tick
	If isOpen = true Then
		If Dire = 0 Then
			Do While Me.Left > (0 - (Me.Width - 40))
				Me.Left -= 5
			Loop
			isOpen = False
		Else
			Do While Me.Left < - 10
				Me.Left += 5
			Loop
			isOpen = False
		End If
	End If
End Sub

Private Sub SlidePanelForm_MouseMove(sender As Object,e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
	Cursor.Current = Cursors.Default

End Sub

Private Sub BottomLeftButton_Click(sender As Object, e As EventArgs) Handles BottomLeftButton.Click
	' Auto2Real is used when TryGetValue finds Base_所属单位 in Auth.Auths. The buttons pass indexes
	' 0, 1, 3, 4, 5 and 2, in order.
	If Auth.Auths.TryGetValue(Base_所属单位,0) Then
		Auto2Real.Start(0)
Else
		OldAuto.Start(0)
End If
End Sub

Private Sub BottomSecondButton_Click(sender As Object, e As EventArgs) Handles BottomSecondButton.Click
	If Auth.Auths.TryGetValue(Base_所属单位,0) Then
		Auto2Real.Start(1)
Else
		OldAuto.Start(1)
End If
End Sub

Private Sub BottomThirdButton_Click(sender As Object, e As EventArgs) Handles BottomThirdButton.Click
	If Auth.Auths.TryGetValue(Base_所属单位,0) Then
		Auto2Real.Start(3)
Else
		OldAuto.Start(3)
End If
End Sub

Private Sub BottomFourthButton_Click(sender As Object, e As EventArgs) Handles BottomFourthButton.Click
	If Auth.Auths.TryGetValue(Base_所属单位,0) Then
		Auto2Real.Start(4)
Else
		OldAuto.Start(4)
End If
End Sub

Private Sub BottomFifthButton_Click(sender As Object, e As EventArgs) Handles BottomFifthButton.Click
	If Auth.Auths.TryGetValue(Base_所属单位,0) Then
		Auto2Real.Start(5)
Else
		OldAuto.Start(5)
End If
End Sub

Private Sub BottomSixthButton_Click(sender As Object, e As EventArgs) Handles BottomSixthButton.Click
	If Auth.Auths.TryGetValue(Base_所属单位,0) Then
		Auto2Real.Start(2)
Else
		OldAuto.Start(2)
End If
End Sub

End Class
