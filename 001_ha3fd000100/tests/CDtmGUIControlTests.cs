/*
 * Checks that a CDtmGUIControl reports its own assembly's full name, and that registering its type
 * adds it to the runtime's client-protocol types and unregistering removes it.
 */
using System;
using IKS.DTM.FDT.Runtime;
using Xunit;

namespace ha3fd000_1_00.Tests
{
    public class CDtmGUIControlTests
    {
        [Fact]
        public void ControlNamesItsAssemblyAndRegistersItsTypeWithTheRuntime()
        {
            using (var control = new CDtmGUIControl())
                Assert.Equal(typeof(CDtmGUIControl).Assembly.FullName, control.AssemblyName);

            // A delegate, so that each assertion queries the registry again instead of reusing a
            // list taken before registering.
            var clientTypes = new Func<Type[]>(() => CRTRegisterServices.GetRegisteredTypes(CRTRegisterServices.RTCommProtocolId.ClientProtocol));
            CDtmGUIControl.RegisterFunction(typeof(CDtmGUIControl));
            Assert.Contains(typeof(CDtmGUIControl), clientTypes());
            CDtmGUIControl.UnregisterFunction(typeof(CDtmGUIControl));
            Assert.DoesNotContain(typeof(CDtmGUIControl), clientTypes());
        }
    }
}
