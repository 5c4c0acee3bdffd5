Partial Public Class frmCheckout
    Inherits Form

    ''' <summary>
    ''' Members take ordinals 0 through 10 in declaration order, so inserting or reordering one
    ''' changes every later value.
    ''' </summary>
    Public Enum DGV_XPT_COLS
        Qty
        StockNo
        SerialNumber
        ItemDescription
        CatalogDescription
        ItemType
        Status
        IssuedTo
        StatusId
        ItemId
        CatalogItemID
    End Enum

    Public Enum ITEM_TYPE
        ''' <summary>
        ''' UNKNOWN is -1, outside the 0 to 2 range of the other types.
        ''' </summary>
        UNKNOWN = -1
        UNIQUE = 0
        COMMODITY = 1
        CONSUMABLE = 2
    End Enum

    Public Enum PROCESS_STEP
        SETTING_ZONE
        GETTING_USER
        GETTING_ITEMS
        GETTING_UNIQUE_ITEM_FOR_CHECKIN
        RESET_TO_START
    End Enum

End Class
