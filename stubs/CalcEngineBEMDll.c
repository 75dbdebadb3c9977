/*
 * Stand-in for the calculation engine CalcEngineBEMDll.dll (a field solver), which can't be had
 * here. It does not solve the field: it computes a lossless result from the surface microstrip
 * formulas, and reports ten progress steps, one per 100 ms of wall time, so that the progress
 * window shows and its Stop button can end the calculation. Its licence claim always refuses, as
 * it stands for a licence server. Mono loads it as libCalcEngineBEMDll.so for
 * Lib "CalcEngineBEMDll.dll". Only the functions that CCalcEngine calls are here.
 */
#include <math.h>
#include <stdio.h>
#include <time.h>

typedef struct { int nFieldID; double dData; } BEMGenCalcData;
typedef struct {
    int nCurrentCalculationStep, nCurrentCalculationStepMax;
    int nCurrentGoalSeekIteration, nCurrentGoalSeekIterationMax;
    double dPrevGoalValue, dPrevImpedance;
} BEMCalcProgress;
typedef struct {
    int nTRConfig, nCalcMode, bResultValid, nResultDimensionUnits;
    double dImpedance, dDelay, dErEff, dInductance, dCer;
} BEMCalcResult;
typedef struct {
    BEMCalcResult udtBEMStdCalcResult;
    int nBEMFreqExtendedResultStructArrMax;
    void *nudtBEMFreqExtendedResultStructureAddress;
} BEMCalcExtendedResult;
typedef struct { int nError, nErrParam1, nErrParam2; double dErrParam3, dErrParam4; } BEMError;

enum { ID_TRCONFIG = 1, ID_CALCULATE_MODE = 10, ID_W2 = 120, ID_W1 = 121, ID_T1 = 122, ID_S1 = 123,
       ID_H1 = 1000, ID_ER1 = 1100 };
enum { ERR_NONE = 0, ERR_USER_TERMINATION = 100, ERR_PARAMETER = 102, ERR_UNKNOWN_TRACK_CONFIGURATION = 103,
       ERR_CALCULATION_MODE = 114 };
enum { MODE_SINGLE_ENDED = 0, MODE_DIFFERENTIAL = 1, MODE_EVEN = 2, MODE_ODD = 3 };

#define STEP_MAX 10
#define STEP_MS 100
#define SPEED_OF_LIGHT 299792458.0

static BEMError error;
static BEMCalcResult result, pending;
static int running;
static struct timespec started;

static int Fail(int nError, int nErrParam1)
{
    error.nError = nError;
    error.nErrParam1 = nErrParam1;
    return 0;
}

int CalcEngineBEMDLLGC(BEMGenCalcData *data, int nGenCalcDataStructMax)
{
    double dTRConfig = 0, dMode = 0, dH1 = 0, dER1 = 0, dW1 = 0, dW2 = 0, dT1 = 0, dS1 = 0;
    double w, z0, zDiff, z, erEff;
    int i, nMode;

    error = (BEMError){0};
    result = (BEMCalcResult){0};
    running = 0;
    for (i = 0; i < nGenCalcDataStructMax; i++) {
        switch (data[i].nFieldID) {
        case ID_TRCONFIG: dTRConfig = data[i].dData; break;
        case ID_CALCULATE_MODE: dMode = data[i].dData; break;
        case ID_H1: dH1 = data[i].dData; break;
        case ID_ER1: dER1 = data[i].dData; break;
        case ID_W1: dW1 = data[i].dData; break;
        case ID_W2: dW2 = data[i].dData; break;
        case ID_T1: dT1 = data[i].dData; break;
        case ID_S1: dS1 = data[i].dData; break;
        }
    }
    nMode = (int)dMode;
    if (dTRConfig <= 0)
        return Fail(ERR_UNKNOWN_TRACK_CONFIGURATION, ID_TRCONFIG);
    if (dMode != nMode || nMode < MODE_SINGLE_ENDED || nMode > MODE_ODD)
        return Fail(ERR_CALCULATION_MODE, ID_CALCULATE_MODE);
    if (dH1 <= 0)
        return Fail(ERR_PARAMETER, ID_H1);
    if (dW1 <= 0)
        return Fail(ERR_PARAMETER, ID_W1);
    if (dER1 < 1)
        return Fail(ERR_PARAMETER, ID_ER1);
    if (dT1 < 0)
        return Fail(ERR_PARAMETER, ID_T1);
    if (nMode != MODE_SINGLE_ENDED && dS1 <= 0)
        return Fail(ERR_PARAMETER, ID_S1);

    w = dW2 > 0 ? (dW1 + dW2) / 2 : dW1;
    z0 = 87 / sqrt(dER1 + 1.41) * log(5.98 * dH1 / (0.8 * w + dT1));
    erEff = (dER1 + 1) / 2 + (dER1 - 1) / 2 / sqrt(1 + 12 * dH1 / w);
    zDiff = 2 * z0 * (1 - 0.48 * exp(-0.96 * dS1 / dH1));
    switch (nMode) {
    case MODE_DIFFERENTIAL: z = zDiff; break;
    case MODE_ODD: z = zDiff / 2; break;
    case MODE_EVEN: z = z0 * z0 / (zDiff / 2); break;
    default: z = z0; break;
    }
    if (!(z > 0))
        return Fail(ERR_PARAMETER, ID_W1);

    pending = (BEMCalcResult){0};
    pending.nTRConfig = (int)dTRConfig;
    pending.nCalcMode = nMode;
    pending.bResultValid = 1;
    pending.dImpedance = z;
    pending.dDelay = sqrt(erEff) / SPEED_OF_LIGHT;
    pending.dErEff = erEff;
    pending.dInductance = z * sqrt(erEff) / SPEED_OF_LIGHT;
    pending.dCer = sqrt(erEff) / (z * SPEED_OF_LIGHT);
    clock_gettime(CLOCK_MONOTONIC, &started);
    running = 1;
    return 1;
}

int CalcEngineBEMDLLQueryCalculationFinished(BEMCalcProgress *pBEMProgress)
{
    struct timespec now;
    long elapsedMs;
    int nStep = STEP_MAX;

    if (running) {
        clock_gettime(CLOCK_MONOTONIC, &now);
        elapsedMs = (now.tv_sec - started.tv_sec) * 1000 + (now.tv_nsec - started.tv_nsec) / 1000000;
        if (elapsedMs / STEP_MS < STEP_MAX) {
            nStep = (int)(elapsedMs / STEP_MS);
        } else {
            running = 0;
            result = pending;
        }
    }
    pBEMProgress->nCurrentCalculationStep = nStep;
    pBEMProgress->nCurrentCalculationStepMax = STEP_MAX;
    return !running;
}

int CalcEngineBEMDLLTerminateCalculation(int bWait)
{
    if (running) {
        running = 0;
        result = (BEMCalcResult){0};
        Fail(ERR_USER_TERMINATION, 0);
    }
    return 1;
}

int CalcEngineBEMDLLQueryFrequencyExtendedCalculationResult(BEMCalcExtendedResult *pExRes)
{
    pExRes->udtBEMStdCalcResult = result;
    return result.bResultValid;
}

void CalcEngineBEMDLLGetError(BEMError *pErr)
{
    *pErr = error;
}

void CalcEngineBEMDLLGetErrorAsString(BEMError *pErr, char *pErrStr, int nStrErrSizeMax)
{
    const char *text;

    switch (pErr->nError) {
    case ERR_NONE: text = "No error"; break;
    case ERR_USER_TERMINATION: text = "Calculation terminated by the user"; break;
    case ERR_PARAMETER: text = "Parameter error: a dimension or dielectric constant is out of range"; break;
    case ERR_UNKNOWN_TRACK_CONFIGURATION: text = "Unknown structure number"; break;
    case ERR_CALCULATION_MODE: text = "Calculation mode error"; break;
    default: text = "Unknown error"; break;
    }
    if (nStrErrSizeMax > 0)
        snprintf(pErrStr, (size_t)nStrErrSizeMax, "%s", text);
}

int CalcEngineBEMDLLClaimFlexLicence(int nLicenceType)
{
    return 0;
}

int CalcEngineBEMDLLReleaseFlexLicence(void)
{
    return 0;
}
