/*
 * Describes what a single Project view supports (sorting, filtering, grouping, highlighting,
 * collapsing and a table) as flags fixed once from the view's screen type. The constructor keeps
 * the view and sets the flags in one switch over view.Screen. All flags are get-only except
 * CanHighlight, which callers may change later.
 */
using Microsoft.Office.Interop.MSProject;

namespace MSProjectUtilities.Models
{
    /// <summary>
    /// MS Project view model
    /// </summary>
    public class MSPViewSingleInfo
    {
        /// <summary>
        /// Indicates whether or not sortability is supported by the view.
        /// </summary>
        public bool CanSort { get; }

        /// <summary>
        /// Indicates whether or not filterability is supported by the view.
        /// </summary>
        public bool CanFilter { get; }

        /// <summary>
        /// Indicates whether or not groupability is supported by the view.
        /// </summary>
        public bool CanGroup { get; }

        /// <summary>
        /// Indicates whether or not collapsable elements are supported by the view.
        /// </summary>
        public bool HasCollapsableItems { get; }

        /// <summary>
        /// Indicates whether or not collapsable elements can be hidden in the view.
        /// </summary>
        public bool CanHideCollapsableItems { get; }

        /// <summary>
        /// Indicates whether or not highlighting is supported by the view.
        /// </summary>
        public bool CanHighlight { get; set; }

        /// <summary>
        /// Indicates whether or not views of this kind have a table.
        /// </summary>
        public bool HasTable { get; }

        /// <summary>
        /// The wrapped view as passed in; it is assigned before the switch, so it is kept even when
        /// the screen type matches no case.
        /// </summary>
        public ViewSingle ViewObj { get; }

        /// <summary>
        /// Initializes a new instance of the <see cref="MSPViewSingleInfo"/> class.
        /// </summary>
        /// <param name="view">The view.</param>
        public MSPViewSingleInfo(ViewSingle view)
        {
            ViewObj = view;
            // Each case sets all seven flags, so the result depends only on the matched screen;
            // unmatched screens fall through to default.
            switch (view.Screen)
            {
                // Gantt, task sheet and task usage are the only screens with every flag true.
                case PjViewScreen.pjGantt:
                    HasCollapsableItems = true;
                    CanHideCollapsableItems = true;
                    CanSort = true;
                    CanFilter = true;
                    CanGroup = true;
                    // CanHighlight starts from this table but, having a public setter, may later
                    // be changed by callers.
                    CanHighlight = true;
                    // HasTable is true for exactly five screens: Gantt, task sheet, resource
                    // sheet, task usage and resource usage.
                    HasTable = true;
                    break;
                // Network diagram allows collapsing, filtering, grouping and highlighting but has
                // no sort and no table.
                case PjViewScreen.pjNetworkDiagram:
                    HasCollapsableItems = true;
                    CanHideCollapsableItems = true;
                    CanSort = false;
                    CanFilter = true;
                    CanGroup = true;
                    CanHighlight = true;
                    HasTable = false;
                    break;
                // Only sorting and filtering are enabled here. The task form, task details form,
                // task name form, resource name form and pjRSVDoNotUse cases use the same pattern.
                case PjViewScreen.pjRelationshipDiagram:
                    HasCollapsableItems = false;
                    CanHideCollapsableItems = false;
                    CanSort = true;
                    CanFilter = true;
                    CanGroup = false;
                    CanHighlight = false;
                    HasTable = false;
                    break;
                case PjViewScreen.pjTaskForm:
                    HasCollapsableItems = false;
                    CanHideCollapsableItems = false;
                    CanSort = true;
                    CanFilter = true;
                    CanGroup = false;
                    CanHighlight = false;
                    HasTable = false;
                    break;
                // Task sheet uses the same all-true set as Gantt.
                case PjViewScreen.pjTaskSheet:
                    HasCollapsableItems = true;
                    CanHideCollapsableItems = true;
                    CanSort = true;
                    CanFilter = true;
                    CanGroup = true;
                    CanHighlight = true;
                    HasTable = true;
                    break;
                // Resource form turns every flag off, giving the same result as the default
                // branch; the resource graph and timeline cases do the same.
                case PjViewScreen.pjResourceForm:
                    HasCollapsableItems = false;
                    CanHideCollapsableItems = false;
                    CanSort = false;
                    CanFilter = false;
                    CanGroup = false;
                    CanHighlight = false;
                    HasTable = false;
                    break;
                // Resource sheet matches the Gantt set except that nothing is collapsible.
                case PjViewScreen.pjResourceSheet:
                    HasCollapsableItems = false;
                    CanHideCollapsableItems = false;
                    CanSort = true;
                    CanFilter = true;
                    CanGroup = true;
                    CanHighlight = true;
                    HasTable = true;
                    break;
                case PjViewScreen.pjResourceGraph:
                    HasCollapsableItems = false;
                    CanHideCollapsableItems = false;
                    CanSort = false;
                    CanFilter = false;
                    CanGroup = false;
                    CanHighlight = false;
                    HasTable = false;
                    break;
                case PjViewScreen.pjRSVDoNotUse:
                    HasCollapsableItems = false;
                    CanHideCollapsableItems = false;
                    CanSort = true;
                    CanFilter = true;
                    CanGroup = false;
                    CanHighlight = false;
                    HasTable = false;
                    break;
                case PjViewScreen.pjTaskDetailsForm:
                    HasCollapsableItems = false;
                    CanHideCollapsableItems = false;
                    CanSort = true;
                    CanFilter = true;
                    CanGroup = false;
                    CanHighlight = false;
                    HasTable = false;
                    break;
                case PjViewScreen.pjTaskNameForm:
                    HasCollapsableItems = false;
                    CanHideCollapsableItems = false;
                    CanSort = true;
                    CanFilter = true;
                    CanGroup = false;
                    CanHighlight = false;
                    HasTable = false;
                    break;
                case PjViewScreen.pjResourceNameForm:
                    HasCollapsableItems = false;
                    CanHideCollapsableItems = false;
                    CanSort = true;
                    CanFilter = true;
                    CanGroup = false;
                    CanHighlight = false;
                    HasTable = false;
                    break;
                // Calendar enables highlighting alone.
                case PjViewScreen.pjCalendar:
                    HasCollapsableItems = false;
                    CanHideCollapsableItems = false;
                    CanSort = false;
                    CanFilter = false;
                    CanGroup = false;
                    CanHighlight = true;
                    HasTable = false;
                    break;
                // Task usage also gets the full set, including hiding of collapsed items.
                case PjViewScreen.pjTaskUsage:
                    HasCollapsableItems = true;
                    CanHideCollapsableItems = true;
                    CanSort = true;
                    CanFilter = true;
                    CanGroup = true;
                    CanHighlight = true;
                    HasTable = true;
                    break;
                // Resource usage has collapsible items that cannot be hidden, unlike task usage.
                case PjViewScreen.pjResourceUsage:
                    HasCollapsableItems = true;
                    CanHideCollapsableItems = false;
                    CanSort = true;
                    CanFilter = true;
                    CanGroup = true;
                    CanHighlight = true;
                    HasTable = true;
                    break;
                case PjViewScreen.pjTimeline:
                    HasCollapsableItems = false;
                    CanHideCollapsableItems = false;
                    CanSort = false;
                    CanFilter = false;
                    CanGroup = false;
                    CanHighlight = false;
                    HasTable = false;
                    break;
                // Resource scheduling is collapsible without hiding, and it sorts, filters and
                // groups, but has no highlighting and no table.
                case PjViewScreen.pjResourceScheduling:
                    HasCollapsableItems = true;
                    CanHideCollapsableItems = false;
                    CanSort = true;
                    CanFilter = true;
                    CanGroup = true;
                    CanHighlight = false;
                    HasTable = false;
                    break;
                // The raw value 22 is matched by number rather than by a named member; it enables
                // filtering only.
                case (PjViewScreen)22:
                    HasCollapsableItems = false;
                    CanHideCollapsableItems = false;
                    CanSort = false;
                    CanFilter = true;
                    CanGroup = false;
                    CanHighlight = false;
                    HasTable = false;
                    break;
                // Any other screen leaves every flag at its default false, so callers get a view
                // that claims no capabilities.
                default:
                    break;
            }
        }
    }
}
