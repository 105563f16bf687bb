/// <summary>
/// Marks this assembly for ToolboxBitmap: the bitmap's resource name is looked up in the assembly
/// of this type, which lives in no namespace.
/// </summary>
internal class resfinder
{
}
