/*
 * Stand-in for the licence library PSec.dll, which can't be had here. It stands for a licence
 * server and always refuses: no licence is granted, claimed or held, there is no licencee name
 * or licence data, days remaining fail and stay 0, and there is no demonstration flag. Mono loads
 * it as libPSec.so for Lib "PSec.dll". Only the functions that CPSecSecurity declares are here.
 */
#include <stdbool.h>
#include <stdio.h>

static const char *STAND_IN_VERSION = "PSec stand-in 1.0";

static bool WriteVersion(char *pTarget, int nTargetSizeMax)
{
    if (nTargetSizeMax <= 0)
        return false;
    snprintf(pTarget, (size_t)nTargetSizeMax, "%s", STAND_IN_VERSION);
    return true;
}

bool PSecGetDllVersionString(char *strTarget, int nTargetSizeMax)
{
    return WriteVersion(strTarget, nTargetSizeMax);
}

bool PSecGetFlexVer(char *pStrOut, int nStrOutMax)
{
    return WriteVersion(pStrOut, nStrOutMax);
}

bool PSecGetFlexLicence(const char *strFeature, const char *strFeatureMinVer, const char *strLicenceFileList, int bQuietOnError)
{
    return false;
}

bool PSecReleaseFlexLicence(const char *strFeature)
{
    return false;
}

bool PSecHasClaimedFlexLicence(const char *strFeature)
{
    return false;
}

bool PSecGetFlexLicenceeName(const char *strFeature, char *pStrTarget, int nStrTargetSizeMax)
{
    return false;
}

bool PSecGetFlexLicenceData(const char *strFeature, char *pStrTarget, int nStrTargetSizeMax)
{
    return false;
}

bool PSecGetFlexLicenceDaysRemaining(const char *strFeature, int *pnDays)
{
    *pnDays = 0;
    return false;
}

bool PSecIsFlexDemonstrationLicence(const char *strFeature, int *pnDemoFlag)
{
    *pnDemoFlag = 0;
    return false;
}

bool PSecResetFlexLicenceSearchPathList(void)
{
    return true;
}
