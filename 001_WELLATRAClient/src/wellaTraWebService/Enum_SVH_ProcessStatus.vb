' Lists the processing stages that are exchanged with the web service as a data contract in the
' server's WELLATRA.DataBase namespace. Values 1 to 12 run consecutively. A second group, 100 to
' 104, carries the Заказ_ prefix, and 13 to 99 are unused.
Option Strict On
Option Explicit On


Namespace wellaTraWebService
    
    ''' <summary>
    ''' Each member carries EnumMemberAttribute with no Value, so the serializer writes the member
    ''' name, not its number, into messages. Renaming a member therefore breaks exchange with the
    ''' server. Serializing a number that matches no member, such as 50, throws instead of being
    ''' sent.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Enum_SVH_ProcessStatus", [Namespace]:="http://schemas.datacontract.org/2004/07/WELLATRA.DataBase")>  _
    Public Enum Enum_SVH_ProcessStatus
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Въезд = 1
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Диспетчеризация = 2
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Открытая_площадка = 3
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        СВХ = 4
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Коммерческий_акт = 5
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Выдан_частично = 6
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Выдан_полностью = 7
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Выезд = 8
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Сведенья_поданы = 9
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Уведомление_о_выдаче = 10
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Регистрация_подтверждения = 11
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Документы_переданы_водителю = 12
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Заказ_ПолучениеДокументов = 100
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Заказ_ПриянтоВРаботу = 101
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Заказ_ГТДПроводящему = 102
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Заказ_НачалоДосмотра = 103
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Заказ_ЗавершениеДосмотра = 104
    End Enum

End Namespace
