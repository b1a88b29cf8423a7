' Wraps a combo box in a captioned group box and adds type-ahead completion, a required-value
' check and list loading from strings. Entering the box bolds the caption and arms mbooDoOnce, so
' the first text change afterwards clears the message and raises ResetCaption. A letter, digit or
' 190 key value sets mbooFind, so the next TextChanged runs FindItem to complete the text from the
' items. Text, validation, selection and double-click activity is re-raised as this control's own
' events, and exceptions go through RaiseException to Xception.Handler.
Imports System

Imports ValreRa.NetzFrame.Syztem
Imports ValreRa.NetzFrame.Desk.Controls0

Namespace NetzFrame.Desk.Controls4
	<Serializable()> _
	Partial Public Class BoxedComboBox
		Inherits ValreRa.NetzFrame.Desk.Controls0.ValidatingUserControlZ

		Public Sub New()
			MyBase.New()

			'This call is required by the Windows Form Designer.
			InitializeComponent()

			'Add any initialization after the InitializeComponent() call

		End Sub

#Region " Declarations "

		''' <summary>
		''' Set on Enter and on Validating, and cleared by the first TextChanged after either, so
		''' the message reset and ResetCaption happen once per visit.
		''' </summary>
		Private mbooDoOnce As Boolean
		Private mstrToolTipText As String
		''' <summary>
		''' KeyDown sets or clears this before each text change, FindItem overwrites it per item,
		''' and it is cleared after a completion.
		''' </summary>
		Private mbooFind As Boolean
		''' <summary>
		''' With a tooltip text set, True lets each text change replace the tooltip with the typed
		''' text; False keeps the set text until Validated replaces it.
		''' </summary>
		Private mbooShowUntilTextChange As Boolean

#End Region

#Region " Properties "

		Public ReadOnly Property CB() As System.Windows.Forms.ComboBox
			Get
				Return Me.ComboBox1
			End Get
		End Property

		''' <summary>
		''' False holds back TextChanged until the user enters the box again.
		''' </summary>
		Public Property TextChangedEventOn() As Boolean = True

		''' <summary>
		''' Inverts ComboBox1.Enabled, so ReadOnly and Enabled are two views of one flag: ReadOnly =
		''' True is the same as Enabled = False.
		''' </summary>
		Public Property [ReadOnly]() As Boolean
			Get
				Return Not Me.ComboBox1.Enabled
			End Get
			Set(ByVal Value As Boolean)
				Me.ComboBox1.Enabled = Not Value
			End Set
		End Property

		Public Property CaptionColor() As Color
			Get
				Return Me.GroupBox1.ForeColor
			End Get
			Set(ByVal Value As Color)
				Me.GroupBox1.ForeColor = Value
			End Set
		End Property

		Public ReadOnly Property Items() As System.Windows.Forms.ComboBox.ObjectCollection
			Get
				Return Me.ComboBox1.Items
			End Get
		End Property

		Public Property Caption() As String
			Get
				Caption = Me.GroupBox1.Text
			End Get
			Set(ByVal Value As String)
				Me.GroupBox1.Text = Value
			End Set
		End Property

		''' <summary>
		''' The optional argument is only used by the setter, where it is stored; the getter ignores
		''' it.
		''' </summary>
		Public Property ToolTipText(Optional ByVal ShowUntilTextChange As Boolean = True) As String
			Get
				Return mstrToolTipText
			End Get
			Set(ByVal Value As String)
				mstrToolTipText = Value
				mbooShowUntilTextChange = ShowUntilTextChange
				Me.ToolTip1.SetToolTip(Me.ComboBox1, Value)
			End Set
		End Property

		Public Overrides Property Text() As String
			Get
				Return Me.ComboBox1.Text
			End Get
			Set(ByVal Value As String)
				' Only the setter trims, so " ab " is stored as "ab", while typed text is returned
				' as it stands.
				Me.ComboBox1.Text = Value.Trim
			End Set
		End Property

		''' <summary>
		''' Tests by attempting CInt on the trimmed text, so any text CInt accepts counts, including
		''' "12.7", which CInt rounds to 13.
		''' </summary>
		Public ReadOnly Property TextIsInteger() As Boolean
			Get
				Try
					Try
						Dim intValue As Integer = CInt(Me.ComboBox1.Text.Trim)
						Return True
					Catch
						Return False
					End Try
				Catch ex As Exception
					RaiseException(ex)
				End Try
			End Get
		End Property

		Public ReadOnly Property TextAsInteger() As Integer
			Get
				Try
					Return CInt(Me.ComboBox1.Text.Trim)
				Catch ex As Exception
					' Nothing becomes 0 for an Integer, so unconvertible text and "0" both give 0;
					' check TextIsInteger to tell them apart.
					Return Nothing
				End Try
			End Get
		End Property

		Public Shadows Property Enabled() As Boolean
			Get
				Return Me.ComboBox1.Enabled
			End Get
			Set(ByVal Value As Boolean)
				Me.ComboBox1.Enabled = Value
			End Set
		End Property

		''' <summary>
		''' The getter ignores aIndex and builds a new collection from each item's ToString. The
		''' setter clears the list first. With -1, each string is added whole. Otherwise each string
		''' is split on commas and the field at aIndex is added, so aIndex 1 on "7,Red,x" adds
		''' "Red". A string with too few fields raises an Expected exception and is skipped while
		''' the rest still load.
		''' </summary>
		Public Overloads Property Strings(Optional ByVal aIndex As Int16 = -1) As Collections.Specialized.StringCollection
			Get
				Try
					Dim oItem As Object
					Dim coll As New Collections.Specialized.StringCollection
					For Each oItem In Me.ComboBox1.Items
						coll.Add(oItem.ToString)
					Next
					Return coll
				Catch ex As Exception
					RaiseException(ex)
				End Try
			End Get

			Set(ByVal Value As Collections.Specialized.StringCollection)
				Try
					' A Nothing value returns before Clear, so the existing items stay.
					If Value Is Nothing Then
						Exit Property
					End If
					Dim strValue As String
					Dim strItem As String
					Me.ComboBox1.Items.Clear()
					Me.SuspendLayout()
					For Each strValue In Value
						If aIndex = -1 Then
							Me.ComboBox1.Items.Add(strValue)
						Else
							Try
								strItem = (strValue.Split(","c))(aIndex)
								Me.ComboBox1.Items.Add(strItem)
							Catch ex As Exception
								Dim strError As String = "String split error for index : " & aIndex.ToString & " on : " & strValue
								RaiseException(strError, ExceptionType.Expected)
							End Try
						End If
					Next
					Me.ResumeLayout()
				Catch ex As Exception
					RaiseException(ex)
				End Try
			End Set
		End Property

#End Region

#Region " Form Events "

		''' <summary>
		''' Handles the inner combo box, and turning TextChangedEventOn back on here is the only
		''' place a False setting is lifted.
		''' </summary>
		Private Sub Me_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.Enter
			Try
				SetFontStyle(Me.GroupBox1, FontStyle.Bold)
				SetFontStyle(Me.ComboBox1, FontStyle.Regular)
				mbooDoOnce = True
				TextChangedEventOn = True
			Catch ex As Exception
				RaiseException(ex)
			End Try
		End Sub

		Private Sub Me_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.Leave
			Try
				SetFontStyle(Me.GroupBox1, FontStyle.Regular)
			Catch ex As Exception
				RaiseException(ex)
			End Try
		End Sub

		Private Sub Combobox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.TextChanged
			Try
				If mbooDoOnce Then
					RaiseMessage("") : RaiseEvent ResetCaption() : mbooDoOnce = False
				End If
				Dim strText As String = CType(sender, ComboBox).Text.Trim
				' Setting Text inside FindItem fires this handler again; the nested FindItem finds
				' the text already equal to the item and exits.
				If mbooFind Then FindItem(strText)
				' With no tooltip text set, the tooltip always shows the typed text.
				If mstrToolTipText Is Nothing Then
					Me.ToolTip1.SetToolTip(Me.ComboBox1, strText)
				Else
					If mbooShowUntilTextChange Then Me.ToolTip1.SetToolTip(Me.ComboBox1, strText)
				End If
				If TextChangedEventOn Then RaiseEvent TextChanged(strText)
			Catch ex As Exception
				RaiseException(ex)
			End Try
		End Sub

		Public Event TextChanged(ByVal aText As String)

		''' <summary>
		''' Matching ignores case and is by prefix unless ExactMatch is set; the first matching item
		''' wins. Typing "re" with an item "Red" sets Text to "Red" and selects from 2 for 3 - 2 = 1
		''' character, the "d", so the next keystroke replaces the suggestion.
		''' </summary>
		Protected Sub FindItem(ByVal Text As String, Optional ByVal ExactMatch As Boolean = False)
			Try
				Dim oItem As Object
				For Each oItem In Me.ComboBox1.Items
					If ExactMatch Then
						If oItem.ToString.ToLower.Equals(Text.ToLower) Then mbooFind = True Else mbooFind = False
					Else
						If oItem.ToString.ToLower.StartsWith(Text.ToLower) Then mbooFind = True Else mbooFind = False
					End If
					If mbooFind Then
						If Me.ComboBox1.Text = oItem.ToString Then Exit For
						Me.ComboBox1.Text = oItem.ToString
						Me.ComboBox1.SelectionStart = Text.Length
						Me.ComboBox1.SelectionLength = Me.ComboBox1.Text.Trim.Length - Text.Length
						mbooFind = False
						Exit For
					End If
				Next
			Catch ex As Exception
				RaiseException(ex)
			End Try
		End Sub

		Private Sub ComboBox1_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ComboBox1.Validating
			Try
				mbooDoOnce = True
				' Compares against the literal placeholder text, and cancelling keeps focus in the
				' combo box until a value is chosen.
				If Me.IsRequired And Me.ComboBox1.Text = "Select an item" Then
					e.Cancel = True : RaiseMessage("Type or select a value.")
				End If
			Catch ex As Exception
				RaiseException(ex)
			End Try
		End Sub

		Private Sub Me_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.Validated
			Try
				Dim strText As String = CType(sender, ComboBox).Text.Trim
				Me.ToolTip1.SetToolTip(Me.ComboBox1, strText)
				' Clears any completion highlight left by FindItem, and the tooltip is reset to
				' the final text.
				Me.ComboBox1.SelectionLength = 0
				RaiseEvent Validated(strText)
			Catch ex As Exception
				RaiseException(ex)
			End Try
		End Sub

		Public Event Validated(ByVal aText As String)

		Private Sub GroupBox1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles GroupBox1.Enter
			Try
				' Passes focus to the combo box, whose Enter handler then bolds the caption.
				Me.ComboBox1.Focus()
			Catch ex As Exception
				RaiseException(ex)
			End Try

		End Sub

#End Region

#Region " ComboBox Events "

		Public Event SelectedIndexChanged(ByVal aIndex As Integer)
		Public Event SelectedValueChanged(ByVal aSelectedValue As Object)

		Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
			Try
				RaiseEvent SelectedIndexChanged(Me.ComboBox1.SelectedIndex)
			Catch ex As Exception
				RaiseException(ex)
			End Try
		End Sub

		Private Sub ComboBox1_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedValueChanged
			Try
				RaiseEvent SelectedValueChanged(Me.ComboBox1.SelectedValue)
			Catch ex As Exception
				RaiseException(ex)
			End Try
		End Sub

		Private Sub ComboBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboBox1.KeyDown
			Try
				Select Case e.KeyValue
					' Key values 65 to 90 and 48 to 57 are the letter and top-row digit keys; only
					' these and 190 arm completion, so Backspace or Delete leaves the text
					' uncompleted.
					Case 65 To 90, 48 To 57, 190
						mbooFind = True : Exit Select
					Case Else : mbooFind = False
				End Select
			Catch ex As Exception
				RaiseException(ex)
			End Try
		End Sub
#End Region

#Region " D-Click Events "

		Public Event ResetCaption()
		''' <summary>
		''' Raised by a double-click on either the group box or the combo box; being Protected, only
		''' derived classes can handle it.
		''' </summary>
		Protected Event DoubleClick()

		Private Sub GroupBox1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles GroupBox1.DoubleClick
			RaiseEvent DoubleClick()
		End Sub

		Private Sub ComboBox1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.DoubleClick
			RaiseEvent DoubleClick()
		End Sub

#End Region

#Region " Exception Events "

		Private Sub MeException(ByVal Ex As System.Exception) Handles MyBase.Exception
			Xception.Handler(Ex)
		End Sub

#End Region

	End Class

End Namespace
