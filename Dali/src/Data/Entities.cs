/*
 * Maps the DALIBuildings tables and the GroupLevels view onto classes for LINQ to SQL. Groups,
 * timers, sequences and holidays share a three-part key of site, controller and ID, so the same ID
 * can recur under each controller. The Name arguments bridge the database's ID spelling and the Id
 * properties, and nullable properties take SQL NULL. The database assigns CustomZone's key,
 * GroupLevels declares no key, and Graphics keys each layout by five integers.
 */
using System;
using System.Data.Linq.Mapping;

namespace Dali.Data
{
    /// <summary>A group of a controller, as copied from the controller's own database.</summary>
    [Table(Name = "Group")]
    public class Group
    {
        /// <summary>
        /// The three key columns let all of a controller's groups be selected by site and
        /// controller, and a single group by its ID as well.
        /// </summary>
        [Column(Name = "SiteID", IsPrimaryKey = true)] public int SiteId { get; set; }
        [Column(Name = "ControllerID", IsPrimaryKey = true)] public int ControllerId { get; set; }
        [Column(Name = "ID", IsPrimaryKey = true)] public int? Id { get; set; }
        [Column] public string Code { get; set; }
        [Column] public string Description { get; set; }
        [Column(Name = "CategoryID")] public int? CategoryId { get; set; }
        [Column] public string Inputs { get; set; }
        [Column] public string Outputs { get; set; }
        [Column] public string Points { get; set; }
        [Column] public string Schedule { get; set; }
        [Column] public string ScheduleFlags { get; set; }
        [Column] public string NVs { get; set; }
        [Column] public string Notes { get; set; }
        [Column(Name = "SelectorID")] public int? SelectorId { get; set; }
    }

    /// <summary>A group with its controller's level, address and lines (the GroupLevels view).</summary>
    [Table(Name = "GroupLevels")]
    public class GroupLevels
    {
        /// <summary>
        /// No column is marked as a key, so LINQ to SQL can read these rows but rejects inserts,
        /// updates and deletes on them.
        /// </summary>
        [Column] public int SiteID { get; set; }
        [Column] public int ControllerID { get; set; }
        [Column] public int? BuildingLevel { get; set; }
        [Column] public string Address { get; set; }
        [Column] public string LineA { get; set; }
        [Column] public string LineB { get; set; }
        [Column] public int? ID { get; set; }
        [Column] public string Code { get; set; }
        [Column] public string Description { get; set; }
    }

    [Table(Name = "CustomZone")]
    public class CustomZone
    {
        /// <summary>
        /// The database assigns the ID on insert and SubmitChanges writes it back into this
        /// property, so a new zone leaves it at 0.
        /// </summary>
        [Column(IsPrimaryKey = true, IsDbGenerated = true)] public int ID { get; set; }
        [Column] public string Name { get; set; }
        [Column] public string Description { get; set; }
        [Column] public string List { get; set; }
        /// <summary>
        /// Unlike the SiteID of the other tables this one is nullable, so a zone row may have no
        /// site.
        /// </summary>
        [Column] public int? SiteID { get; set; }
    }

    [Table(Name = "Timer")]
    public class Timer
    {
        /// <summary>
        /// Timer rows use the same three-part key as Group rows; Suspended and the schedule fields
        /// may all be NULL.
        /// </summary>
        [Column(Name = "SiteID", IsPrimaryKey = true)] public int SiteId { get; set; }
        [Column(Name = "ControllerID", IsPrimaryKey = true)] public int ControllerId { get; set; }
        [Column(Name = "ID", IsPrimaryKey = true)] public int? Id { get; set; }
        [Column] public string Code { get; set; }
        [Column] public string Description { get; set; }
        [Column] public bool? Enabled { get; set; }
        [Column] public bool? Suspended { get; set; }
        [Column] public DateTime? StartDate { get; set; }
        [Column] public int? Duration { get; set; }
        [Column] public byte? Frequency { get; set; }
        [Column] public int? Mask { get; set; }
        [Column] public int? Style { get; set; }
        [Column] public int? StartTime { get; set; }
        [Column] public int? EndTime { get; set; }
        [Column] public int? Interval { get; set; }
    }

    [Table(Name = "Sequence")]
    public class Sequence
    {
        /// <summary>
        /// Sequence rows use the same three-part key; Steps holds the whole sequence in one text
        /// column.
        /// </summary>
        [Column(Name = "SiteID", IsPrimaryKey = true)] public int SiteId { get; set; }
        [Column(Name = "ControllerID", IsPrimaryKey = true)] public int ControllerId { get; set; }
        [Column(Name = "ID", IsPrimaryKey = true)] public int? Id { get; set; }
        [Column] public string Code { get; set; }
        [Column] public string Description { get; set; }
        [Column] public bool? Enabled { get; set; }
        [Column] public string Steps { get; set; }
    }

    [Table(Name = "Holiday")]
    public class Holiday
    {
        /// <summary>
        /// Holiday rows use the same three-part key; StartDate and Duration may be NULL.
        /// </summary>
        [Column(Name = "SiteID", IsPrimaryKey = true)] public int SiteId { get; set; }
        [Column(Name = "ControllerID", IsPrimaryKey = true)] public int ControllerId { get; set; }
        [Column(Name = "ID", IsPrimaryKey = true)] public int? Id { get; set; }
        [Column] public string Code { get; set; }
        [Column] public string Description { get; set; }
        [Column] public bool? Enabled { get; set; }
        [Column] public DateTime? StartDate { get; set; }
        [Column] public int? Duration { get; set; }
    }

    /// <summary>The layout (graphics path) of a site, level, controller, group or custom zone; -1 in the keys that don't apply.</summary>
    [Table(Name = "Graphics")]
    public class Graphics
    {
        /// <summary>
        /// All five keys are non-nullable and together form the key. A site's own layout is, for
        /// example, (3, -1, -1, -1, -1), and each five-key combination holds at most one Path.
        /// </summary>
        [Column(IsPrimaryKey = true)] public int SiteID { get; set; }
        [Column(IsPrimaryKey = true)] public int BuildingLevel { get; set; }
        [Column(IsPrimaryKey = true)] public int ControllerID { get; set; }
        [Column(IsPrimaryKey = true)] public int GroupID { get; set; }
        [Column(IsPrimaryKey = true)] public int CustomZoneID { get; set; }
        [Column] public string Path { get; set; }
    }
}
