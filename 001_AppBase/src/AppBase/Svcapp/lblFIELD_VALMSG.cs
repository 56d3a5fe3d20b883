/*
 * Declares an empty class in this namespace; it has no members.
 */
using System.Data.Entity;
using System.Data.Entity.Validation;
using APPBASE.Svcbiz;
using APPBASE.Models;
using APPBASE.Svcapp;

namespace APPBASE.Svcapp
{
    public class lblFIELD_VALMSG
    {
    }
}
