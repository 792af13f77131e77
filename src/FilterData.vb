''' <summary>
''' Holds list filter settings (region, standard and free text) whose default is "All", "All" and
''' empty; Reset restores that default and IsDefault reports it.
''' </summary>
Public Class FilterData

        Friend Sub New()
            Initialize()
        End Sub

        Friend Sub Initialize()
            _SelectedRegionName = "All"
            _SelectedStandardName = "All"
            _FilterText = String.Empty
        End Sub

        Friend Property SelectedRegionName() As String
        Friend Property SelectedStandardName() As String
        Friend Property FilterText() As String

        Friend ReadOnly Property IsDefault() As Boolean
            Get
                Return Me.IsDefaultFilter()
            End Get
        End Property

        Friend Sub Reset()
            Me.Initialize()
        End Sub

        Private Function IsDefaultFilter() As Boolean

            ' Default only when both names equal "All" exactly and FilterText is Nothing or empty;
            ' a non-empty filter text alone makes the filter non-default.
            If _SelectedRegionName = "All" _
                AndAlso _SelectedStandardName = "All" _
                And String.IsNullOrEmpty(_FilterText) Then

                Return True

            Else

                Return False

            End If

        End Function

    End Class
