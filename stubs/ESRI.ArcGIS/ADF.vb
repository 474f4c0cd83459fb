' Stand-in for ArcObjects (ESRI.ArcGIS.ADF, ADF.BaseClasses, ADF.CATIDs) written for this project.
Namespace ESRI.ArcGIS.ADF.BaseClasses

    Public MustInherit Class BaseCommand
        Protected m_category As String
        Protected m_caption As String
        Protected m_message As String
        Protected m_toolTip As String
        Protected m_name As String
        Protected m_bitmap As System.Drawing.Bitmap
        Protected m_enabled As Boolean = True

        Public Overridable ReadOnly Property Caption As String
            Get
                Return m_caption
            End Get
        End Property
        Public Overridable ReadOnly Property Tooltip As String
            Get
                Return m_toolTip
            End Get
        End Property
        Public Overridable ReadOnly Property Bitmap As System.Drawing.Bitmap
            Get
                Return m_bitmap
            End Get
        End Property
        Public Overridable ReadOnly Property Enabled As Boolean
            Get
                Return m_enabled
            End Get
        End Property

        Public MustOverride Sub OnCreate(ByVal hook As Object)
        Public MustOverride Sub OnClick()
    End Class

    ''' <summary>One entry of a toolbar or menu: a command type or a ProgID, and whether a group begins before it.</summary>
    Public NotInheritable Class BarItem
        Public ReadOnly Property ItemType As Type
        Public ReadOnly Property ProgId As String
        Public ReadOnly Property BeginsGroup As Boolean
        Public Sub New(itemType As Type, progId As String, beginsGroup As Boolean)
            Me.ItemType = itemType
            Me.ProgId = progId
            Me.BeginsGroup = beginsGroup
        End Sub
    End Class

    ''' <summary>What BaseToolbar and BaseMenu share: the items recorded by AddItem/BeginGroup, in order.</summary>
    Public MustInherit Class BaseCommandBar
        Private ReadOnly _items As New List(Of BarItem)
        Private _groupPending As Boolean

        Public ReadOnly Property Items As IReadOnlyList(Of BarItem)
            Get
                Return _items
            End Get
        End Property
        Public MustOverride ReadOnly Property Caption As String
        Public MustOverride ReadOnly Property Name As String

        Protected Sub AddItem(ByVal itemType As Type)
            _items.Add(New BarItem(itemType, Nothing, _groupPending))
            _groupPending = False
        End Sub
        Protected Sub AddItem(ByVal progId As String)
            _items.Add(New BarItem(Nothing, progId, _groupPending))
            _groupPending = False
        End Sub
        Protected Sub BeginGroup()
            _groupPending = True
        End Sub
    End Class

    Public MustInherit Class BaseToolbar
        Inherits BaseCommandBar
    End Class

    Public MustInherit Class BaseMenu
        Inherits BaseCommandBar
    End Class

End Namespace

Namespace ESRI.ArcGIS.ADF.CATIDs

    ''' <summary>Component category registration; there is no registry here, so it does nothing.</summary>
    Public Class MxCommands
        Public Shared Sub Register(ByVal regKey As String)
        End Sub
        Public Shared Sub Unregister(ByVal regKey As String)
        End Sub
    End Class

    Public Class MxCommandBars
        ''' <summary>
        ''' As with MxCommands, registration does nothing in this stub, while the library writes the
        ''' command bar component category under the given registry key.
        ''' </summary>
        Public Shared Sub Register(ByVal regKey As String)
        End Sub
        Public Shared Sub Unregister(ByVal regKey As String)
        End Sub
    End Class

End Namespace
