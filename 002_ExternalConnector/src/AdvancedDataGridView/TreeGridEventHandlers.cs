/*
 * Declares four handler delegate types, each taking a sender plus arguments for a collapse or
 * expand event.
 */
namespace AdvancedDataGridView
{
    public delegate void CollapsedEventHandler(object sender, CollapsedEventArgs e);

    public delegate void CollapsingEventHandler(object sender, CollapsingEventArgs e);

    public delegate void ExpandedEventHandler(object sender, ExpandedEventArgs e);

    public delegate void ExpandingEventHandler(object sender, ExpandingEventArgs e);
}
