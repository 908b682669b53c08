Namespace EngineeringTools.HMI.WinCCFlexible
''' <summary>
''' Start numbers of the message ranges per module type. It derives from Component, so PropertyGrid
''' shows the Description attributes.
''' </summary>
Public Class WinCCFlexibleAlarmMessageSettings
    Inherits System.ComponentModel.Component

    ''' <summary>
    ''' The defaults leave gaps between types of 2000 for actuators, digital inputs and analog
    ''' inputs, and 1000 for counters and regulators. A module number at or above its gap produces
    ''' the same message number as a module of the next type.
    ''' </summary>
    Private _BeginningMessagesUnit As Integer = 7000
    Private _BeginningMessagesActs As Integer = 0
    Private _BeginningMessagesDIn As Integer = 2000
    Private _BeginningMessagesAIn As Integer = 4000
    Private _BeginningMessagesPID As Integer = 6000
    Private _BeginningMessagesCnt As Integer = 5000

    ''' <summary>
    ''' Offset of the beginning of the Messages related to the respective Control Module
    ''' </summary>
    <System.ComponentModel.Description("Offset of the beginning of the Messages related to the respective Control Module")> _
    Public Property BeginningMessagesActs() As Integer
        Get
            Return _BeginningMessagesActs
        End Get
        Set(ByVal value As Integer)
            _BeginningMessagesActs = value
        End Set
    End Property
    ''' <summary>
    ''' Offset of the beginning of the Messages related to the respective Control Module
    ''' </summary>
    <System.ComponentModel.Description("Offset of the beginning of the Messages related to the respective Control Module")> _
    Public Property BeginningMessagesDIn() As Integer
        Get
            Return _BeginningMessagesDIn
        End Get
        Set(ByVal value As Integer)
            _BeginningMessagesDIn = value
        End Set
    End Property
    ''' <summary>
    ''' Offset of the beginning of the Messages related to the respective Control Module
    ''' </summary>
    <System.ComponentModel.Description("Offset of the beginning of the Messages related to the respective Control Module")> _
    Public Property BeginningMessagesAIn() As Integer
        Get
            Return _BeginningMessagesAIn
        End Get
        Set(ByVal value As Integer)
            _BeginningMessagesAIn = value
        End Set
    End Property
    ''' <summary>
    ''' Offset of the beginning of the Messages related to the respective Control Module
    ''' </summary>
    <System.ComponentModel.Description("Offset of the beginning of the Messages related to the respective Control Module")> _
    Public Property BeginningMessagesPID() As Integer
        Get
            Return _BeginningMessagesPID
        End Get
        Set(ByVal value As Integer)
            _BeginningMessagesPID = value
        End Set
    End Property
    ''' <summary>
    ''' Offset of the beginning of the Messages related to the respective Control Module
    ''' </summary>
    <System.ComponentModel.Description("Offset of the beginning of the Messages related to the respective Control Module")> _
    Public Property BeginningMessagesCnt() As Integer
        Get
            Return _BeginningMessagesCnt
        End Get
        Set(ByVal value As Integer)
            _BeginningMessagesCnt = value
        End Set
    End Property

    Public Property BeginningMessagesUnit() As Integer
        Get
            Return _BeginningMessagesUnit
        End Get
        Set(ByVal value As Integer)
            _BeginningMessagesUnit = value
        End Set
    End Property

End Class
End Namespace
