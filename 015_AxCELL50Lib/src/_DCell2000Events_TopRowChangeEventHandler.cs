/*
 * Defines a handler signature for methods that take the sender and a
 * _DCell2000Events_TopRowChangeEvent argument.
 */
namespace AxCELL50Lib
{
    public delegate void _DCell2000Events_TopRowChangeEventHandler(object sender, _DCell2000Events_TopRowChangeEvent e);

}
