namespace Dali.Data.Compact
{
    /// <summary>A group's status as the controller data service (003 IControllerDataService) returns it; no member is read.</summary>
    public class GroupStatus
    {
    }
}
