using System.Data.Entity;
using System.Collections.Concurrent;
using APPBASE.Svcapp;

namespace APPBASE.Svcapp
{
}
