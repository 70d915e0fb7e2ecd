/*
 * Declares Setting as an internal class that has no fields, methods or other members.
 */
using System.Windows.Forms;

namespace OComCal
{
    internal class Setting
    {
    }
}
