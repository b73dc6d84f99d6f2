using SampleProject.Model.Entity.Alarm;

namespace SampleProject.Model.Alarm
{
    /// <summary>
    /// 異常付帯情報の定義（データベースの ErrorAdditionalInformation の行）
    /// </summary>
    public class ErrorAdditionalInformationItem : ErrorAdditionalInformationEntity
    {
    }
}
