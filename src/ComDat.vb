''' <summary>
''' Holds the values for one command as plain properties: Cmd, an address (Adr) or an address range
''' (Adr_st, Adr_en), SizeTx and SizeRx with the byte arrays DatTx and DatRx, further Integer
''' fields, and an Info string. The class has no logic. Each property reads and writes its private
''' backing field without validation, and no property depends on another. Until they are set, the
''' Integer properties read 0, while DatTx, DatRx and Info read Nothing.
''' </summary>
Public Class ComDat
    Private _Cmd As Integer
    Public Property Cmd() As Integer
        Get
            Return _Cmd
        End Get
        Set(ByVal value As Integer)
            _Cmd = value
        End Set
    End Property
    Private _Adr As Integer
    Public Property Adr() As Integer
        Get
            Return _Adr
        End Get
        Set(ByVal value As Integer)
            _Adr = value
        End Set
    End Property

    'When you execute more than 256 data at a time, we need an start address and an end address.
    Private _Adr_st As Integer
    Public Property Adr_st() As Integer
        Get
            Return _Adr_st
        End Get
        Set(ByVal value As Integer)
            _Adr_st = value
        End Set
    End Property
    ''' <summary>
    ''' Nothing ties Adr_en to Adr_st or to Adr, so any ordering between them is up to the code that
    ''' sets them.
    ''' </summary>
    Private _Adr_en As Integer
    Public Property Adr_en() As Integer
        Get
            Return _Adr_en
        End Get
        Set(ByVal value As Integer)
            _Adr_en = value
        End Set
    End Property


    ''' <summary>
    ''' SizeTx and SizeRx are stored separately from the arrays below, and nothing checks either one
    ''' against an array's length.
    ''' </summary>
    Private _SizeTx As Integer
    Public Property SizeTx() As Integer
        Get
            Return _SizeTx
        End Get
        Set(ByVal value As Integer)
            _SizeTx = value
        End Set
    End Property
    Private _SizeRx As Integer
    Public Property SizeRx() As Integer
        Get
            Return _SizeRx
        End Get
        Set(ByVal value As Integer)
            _SizeRx = value
        End Set
    End Property
    ''' <summary>
    ''' The setter keeps the array reference it is given, so later changes to that array, made
    ''' through the caller or through this property, are seen by both.
    ''' </summary>
    Private _DatTx As Byte()
    Public Property DatTx() As Byte()
        Get
            Return _DatTx
        End Get
        Set(ByVal value As Byte())
            _DatTx = value
        End Set
    End Property
    Private _DatRx As Byte()
    Public Property DatRx() As Byte()
        Get
            Return _DatRx
        End Get
        Set(ByVal value As Byte())
            _DatRx = value
        End Set
    End Property
    Private _Opr As Integer
    Public Property Opr() As Integer
        Get
            Return _Opr
        End Get
        Set(ByVal value As Integer)
            _Opr = value
        End Set
    End Property
    Private _Csum As Integer
    Public Property Csum() As Integer
        Get
            Return _Csum
        End Get
        Set(ByVal value As Integer)
            _Csum = value
        End Set
    End Property
    Private _Fdb As Integer
    Public Property Fdb() As Integer
        Get
            Return _Fdb
        End Get
        Set(ByVal value As Integer)
            _Fdb = value
        End Set
    End Property
    Private _Info As String
    Public Property Info() As String
        Get
            Return _Info
        End Get
        Set(ByVal value As String)
            _Info = value
        End Set
    End Property
    Private _Retry As Integer
    Public Property Retry() As Integer
        Get
            Return _Retry
        End Get
        Set(ByVal value As Integer)
            _Retry = value
        End Set
    End Property
End Class
