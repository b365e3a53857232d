/*
 * Declares a public callback type that takes one TestVar and returns nothing.
 */
namespace Velvibex.GaldaTia.Mds
{
    public delegate void ValueChangedEventHandler(TestVar testVar);     
} 
