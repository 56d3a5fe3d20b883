namespace APPBASE.Models
{
    /// <summary>
    /// Carries one validation error as an identifier paired with its message text.
    /// </summary>
    public class ValidationMSG_VM
    {
        public string VAL_ERRID { get; set; }
        public string VAL_ERRMSG { get; set; }
    }
}
