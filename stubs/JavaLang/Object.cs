// Stand-in for the J# runtime's java.lang.Object, which cannot be had here: OperationJS only
// derives from it, so the class is empty.
namespace java.lang
{
	public class Object
	{
	}
}
