Imports System.Windows.Media
Imports GallaTor.DesignPatterns.Mvvm.ViewModel

Namespace GallaTor.UI.Wpf.Controls

	''' <summary>
	''' What a <see cref="WindowBanner"/> shows: a title, a description and an image.
	''' </summary>
	Public Class WindowBannerViewModel
		Inherits BaseViewModel

#Region "Champs"
		Private _Titre As String
		Private _Description As String
		Private _Image As ImageSource
		''' <summary>
		''' Positive infinity is also the WPF default of MaxHeight and MaxWidth, so a value left
		''' untouched does not cap the image.
		''' </summary>
		Private _ImageMaxHeight As Double = Double.PositiveInfinity
		Private _ImageMaxWidth As Double = Double.PositiveInfinity
		''' <summary>
		''' False until set, so a new banner stays collapsed until the caller turns it on.
		''' </summary>
		Private _Show As Boolean
#End Region

#Region "Propriétés"
		Public Property Titre As String
			Get
				Return _Titre
			End Get
			Set(ByVal value As String)
				_Titre = value
				' PropertyChanged is raised on every set, even when the value is unchanged; the
				' banner's binding of the same name then refreshes.
				OnPropertyChanged(NameOf(Titre))
			End Set
		End Property

		Public Property Description As String
			Get
				Return _Description
			End Get
			Set(ByVal value As String)
				_Description = value
				OnPropertyChanged(NameOf(Description))
			End Set
		End Property

		Public Property Image As ImageSource
			Get
				Return _Image
			End Get
			Set(ByVal value As ImageSource)
				_Image = value
				OnPropertyChanged(NameOf(Image))
			End Set
		End Property

		Public Property ImageMaxHeight As Double
			Get
				Return _ImageMaxHeight
			End Get
			Set(ByVal value As Double)
				' Passed as is to the image's MaxHeight; a value of 48 keeps the image at most 48
				' units tall.
				_ImageMaxHeight = value
				OnPropertyChanged(NameOf(ImageMaxHeight))
			End Set
		End Property

		Public Property ImageMaxWidth As Double
			Get
				Return _ImageMaxWidth
			End Get
			Set(ByVal value As Double)
				_ImageMaxWidth = value
				OnPropertyChanged(NameOf(ImageMaxWidth))
			End Set
		End Property

		''' <summary>
		''' False (the default) hides the banner.
		''' </summary>
		Public Property Show As Boolean
			Get
				Return _Show
			End Get
			Set(ByVal value As Boolean)
				' True makes the banner's converter return Visible; False collapses it again.
				_Show = value
				OnPropertyChanged(NameOf(Show))
			End Set
		End Property
#End Region

	End Class

End Namespace
