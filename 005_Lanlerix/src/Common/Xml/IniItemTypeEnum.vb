' Three choices of what to read from an item: keys, values, or both.
Imports System
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Xml.Schema

Namespace Common.Xml

    Enum IniItemTypeEnum
        GetKeys
        GetValues
        GetKeysAndValues
    End Enum
End Namespace
