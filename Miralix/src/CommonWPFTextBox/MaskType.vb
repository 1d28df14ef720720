Namespace CommonWPFTextBox
''' <summary>
''' No explicit values are given, so the members are numbered 0 to 3 in declaration order.
''' Reordering them changes any stored number.
''' </summary>
Public Enum MaskType
    ''' <summary>
    ''' 制限なし
    ''' </summary>
    ''' <remarks></remarks>
    Any

    ''' <summary>
    ''' 数値(Int)
    ''' </summary>
    ''' <remarks></remarks>
    Int

    ''' <summary>
    ''' 英単語(半角英字A-z)
    ''' </summary>
    ''' <remarks></remarks>
    WORD

    ''' <summary>
    ''' 10進数値(Int)
    ''' </summary>
    ''' <remarks></remarks>
    Dec
End Enum
End Namespace
