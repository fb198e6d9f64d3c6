Imports GallaTor.DesignPatterns.Mvvm.ViewModel

Namespace GallaTor.UI.Wpf.Controls

	''' <summary>
	''' View model of a combo box with its label: the items listed, how they are shown and valued.
	''' </summary>
	Public Class LabeledComboBoxViewModel
		Inherits BaseViewModel

#Region "Champs"
		Private ReadOnly _ItemsSource As IEnumerable
		Private _ListEnabled As Boolean
		Private _LabelText As String
		Private _ShowLabel As Boolean
		Private _DisplayMemberPath As String
		Private _SelectedValuePath As String
#End Region

#Region "Constructeur"
		''' <param name="itemsSource">Items of the list.</param>
		Public Sub New(ByVal itemsSource As IEnumerable)
			_ItemsSource = itemsSource
		End Sub
#End Region

#Region "Propriétés"
		Public ReadOnly Property ItemsSource As IEnumerable
			Get
				Return _ItemsSource
			End Get
		End Property

		Public Property ListEnabled As Boolean
			Get
				Return _ListEnabled
			End Get
			Set(ByVal value As Boolean)
				_ListEnabled = value
				OnPropertyChanged(NameOf(ListEnabled))
			End Set
		End Property

		Public Property LabelText As String
			Get
				Return _LabelText
			End Get
			Set(ByVal value As String)
				_LabelText = value
				OnPropertyChanged(NameOf(LabelText))
			End Set
		End Property

		Public Property ShowLabel As Boolean
			Get
				Return _ShowLabel
			End Get
			Set(ByVal value As Boolean)
				_ShowLabel = value
				OnPropertyChanged(NameOf(ShowLabel))
			End Set
		End Property

		''' <summary>
		''' Property of the items shown in the list.
		''' </summary>
		Public Property DisplayMemberPath As String
			Get
				Return _DisplayMemberPath
			End Get
			Set(ByVal value As String)
				_DisplayMemberPath = value
				OnPropertyChanged(NameOf(DisplayMemberPath))
			End Set
		End Property

		''' <summary>
		''' Property of the items given as the selected value.
		''' </summary>
		Public Property SelectedValuePath As String
			Get
				Return _SelectedValuePath
			End Get
			Set(ByVal value As String)
				_SelectedValuePath = value
				OnPropertyChanged(NameOf(SelectedValuePath))
			End Set
		End Property
#End Region

	End Class

End Namespace
