namespace LibCommon.FormModels
{
    /// <summary>Marks a status check; it declares no members.</summary>
    public interface ICheck
    {
    }
}
