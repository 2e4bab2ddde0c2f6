' Declares the gesture kinds, event-argument classes and delegate signatures that clsFormRes uses
' for its events, plus a routine that detaches the shared MouseMove handler. That routine walks
' colMouseMoveCtrl, removes MouseMoveCtrl from each entry's MouseMove event, then empties the
' collection.
Imports C1.Win.C1Ribbon

Partial Public Class clsFormRes

#Region "Gestures"
	Public Enum enumGestureAction
		none
		Tap
		DoubleTab
		PressAndHold
		Slide
		Swipe
		Turn
		Pinch
		Stretch
	End Enum

	Private Enum enumGestureState
		none
		PointerEntered
		PointerReleased
		PointerPressed
		PointerMoved
		Holding
		ManipulationDelta
		LeftTapped
		RightTapped
		DoubleTapped
		FingerWishRight
		FingerWishLeft
		FingerWishDown
		FingerWishUp
		FingerWishDiagonal
		FingerMoveRight
		FingerMoveLeft
		FingerMoveDown
		FingerMoveUp
		DoubleFingerMove
		DoubleFingerZoom
		DoubleFingerRotate
	End Enum

	''' <summary>
	''' Callback signature that reports the object a gesture hit, its position and the recognised
	''' enumGestureAction.
	''' </summary>
	Public Delegate Sub GestureActionEventHandler(ByVal currentObject As Object, ByVal pos As Point, ByVal action As enumGestureAction)
	Public Delegate Sub ZoomFactorChangedEventHandler(ByVal zoomFaktor As Single)

#End Region

#Region "UserDefinedFunctions"

	Public Class evUserFktArgs

		Public handled As Boolean
		Public fktName As String
		Public subFktName As String
		Public path As String
		Public parameter As String
		Public keyCode As Keys
		Public shift As Integer
		Public buttonUp As Boolean
		Public mouseClick As Boolean
		Public msgBoxResult As MsgBoxResult
		Public userRightsResult As Integer
		Public doResize As Boolean
		Public cFormRes As clsFormRes
		Public ctrl As Control = Nothing


	End Class

	''' <summary>
	''' The args are passed ByRef, so a handler may replace the whole evUserFktArgs object and the
	''' caller then sees the new instance.
	''' </summary>
	Public Delegate Sub evUserFktEventHandler(ByRef e As evUserFktArgs)

#End Region

#Region "ShowErrorLine"

	Public Class evErrLineArgs

		Public bereich As String
		Public meldetext As String
		Public prior As Integer
		Public backColor As Color
		Public foreColor As Color
	End Class

	Public Delegate Sub errLineEventHandler(ByVal e As evErrLineArgs)
#End Region

	Public Delegate Sub refreshFormEventHandler()
	Public Delegate Sub refreshFormAfterEditEventHandler()

	Private Sub removeMouseMoveHandle()

		Try
			Try
				Dim objCtrl As Object
				For Each objCtrl In colMouseMoveCtrl
					' Each removal has its own Try, so one failing entry does not stop the rest
					' from being detached.
					Try
						' ToolStrip items are not Controls, so the cast depends on the exact
						' runtime type name. Any other type name, including derived types, goes to
						' Case Else and is cast to Control.
						Select Case objCtrl.GetType.Name
							Case "ToolStripTextBox"
								Dim cText As ToolStripTextBox = CType(objCtrl, ToolStripTextBox)
								RemoveHandler cText.MouseMove, AddressOf MouseMoveCtrl
							Case "ToolStripMenuItem"
								Dim cItem As ToolStripItem = CType(objCtrl, ToolStripItem)
								RemoveHandler cItem.MouseMove, AddressOf MouseMoveCtrl
							Case Else
								Dim cControl As System.Windows.Forms.Control = CType(objCtrl, System.Windows.Forms.Control)
								RemoveHandler cControl.MouseMove, AddressOf MouseMoveCtrl
						End Select
					Catch ex As Exception
					End Try
				Next
			Catch ex As Exception
			End Try
			' Runs even if the loop above threw, so the collection is always emptied once
			' detaching has been attempted.
			colMouseMoveCtrl.Clear()
		Catch ex As Exception
		End Try
	End Sub

End Class
