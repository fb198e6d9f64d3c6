/*
 * Lists dependency-injection lifetimes, numbered from 1 so the default value 0 names none of them.
 */
namespace GallaTor.Hosting;

public enum DIRegisterMode
{
    Singleton = 1,
    Scoped = 2,
    Transient = 3
}
