/*
 * Declares the handler signature taking a sender and HeaderSectionConformableEventArgs.
 */
using System;
using JALVAVEL.Windows;
namespace JALVAVEL.Windows
{
    public delegate void HeaderSectionConformableEventHandler(Object sender, HeaderSectionConformableEventArgs ea);	
}
