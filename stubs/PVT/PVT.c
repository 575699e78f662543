/*
 * Stand-in for PVT.dll, the native library the PVT test tab calls to preview a PVT table.
 * The table calls store the knots (time in ms, position, velocity in units/ms); get_PvtTable samples the
 * piecewise cubic (Hermite) motion through them: time, position, velocity and acceleration.
 * Built as libPVT.so, which Mono loads for DllImport("PVT.dll").
 */
#include <stdlib.h>

static int knot_count = 0;
static double *knot_time = NULL;
static double *knot_pos = NULL;
static double *knot_vel = NULL;

static int alloc_knots(unsigned int n)
{
    if (n < 2)
        return 0;
    knot_time = realloc(knot_time, n * sizeof(double));
    knot_pos = realloc(knot_pos, n * sizeof(double));
    knot_vel = realloc(knot_vel, n * sizeof(double));
    knot_count = (int)n;
    return 1;
}

/* Velocities from the neighbouring points; the table starts and ends at rest. */
static void central_velocities(void)
{
    int k;
    knot_vel[0] = 0;
    knot_vel[knot_count - 1] = 0;
    for (k = 1; k < knot_count - 1; k++)
    {
        double dt = knot_time[k + 1] - knot_time[k - 1];
        knot_vel[k] = dt > 0 ? (knot_pos[k + 1] - knot_pos[k - 1]) / dt : 0;
    }
}

static void absolute_knots(unsigned int n, const unsigned int *time, const int *pos)
{
    unsigned int k;
    for (k = 0; k < n; k++)
    {
        knot_time[k] = time[k];
        knot_pos[k] = pos[k];
    }
}

/* Position-time table given as steps: each entry after the first is the change from the one before. */
short PtTable(unsigned int count, const unsigned int *time, const int *pos)
{
    unsigned int k;
    if (!alloc_knots(count))
        return 1;
    knot_time[0] = time[0];
    knot_pos[0] = pos[0];
    for (k = 1; k < count; k++)
    {
        knot_time[k] = knot_time[k - 1] + time[k];
        knot_pos[k] = knot_pos[k - 1] + pos[k];
    }
    central_velocities();
    return 0;
}

short PvtTable(unsigned int count, const unsigned int *time, const int *pos, const double *vel)
{
    unsigned int k;
    if (!alloc_knots(count))
        return 1;
    absolute_knots(count, time, pos);
    for (k = 0; k < count; k++)
        knot_vel[k] = vel[k];
    return 0;
}

/* Clamped cubic spline: the given start and end velocities, continuous acceleration at every inner point. */
short PvtTableComplete(unsigned int count, const unsigned int *time, const int *pos, double velBegin, double velEnd)
{
    int n, k;
    double *diag, *upper, *rhs;
    if (!alloc_knots(count))
        return 1;
    absolute_knots(count, time, pos);
    n = knot_count;
    knot_vel[0] = velBegin;
    knot_vel[n - 1] = velEnd;
    diag = calloc(n, sizeof(double));
    upper = calloc(n, sizeof(double));
    rhs = calloc(n, sizeof(double));
    for (k = 1; k < n - 1; k++)
    {
        double h0 = knot_time[k] - knot_time[k - 1];
        double h1 = knot_time[k + 1] - knot_time[k];
        double lower = h1;
        if (h0 <= 0 || h1 <= 0)
        {
            free(diag); free(upper); free(rhs);
            return 2;
        }
        diag[k] = 2 * (h0 + h1);
        upper[k] = h0;
        rhs[k] = 3 * (h1 * (knot_pos[k] - knot_pos[k - 1]) / h0 + h0 * (knot_pos[k + 1] - knot_pos[k]) / h1);
        if (k == 1)
            rhs[k] -= lower * velBegin;
        else
        {
            double m = lower / diag[k - 1];
            diag[k] -= m * upper[k - 1];
            rhs[k] -= m * rhs[k - 1];
        }
        if (k == n - 2)
            rhs[k] -= upper[k] * velEnd;
    }
    for (k = n - 2; k >= 1; k--)
        knot_vel[k] = (rhs[k] - (k < n - 2 ? upper[k] * knot_vel[k + 1] : 0)) / diag[k];
    free(diag); free(upper); free(rhs);
    return 0;
}

/* Position-time table with an S-curve share per point; the preview passes through the points as PtTable does. */
short PvtTablePercent(unsigned int count, const unsigned int *time, const int *pos, const double *percent)
{
    (void)percent;
    if (!alloc_knots(count))
        return 1;
    absolute_knots(count, time, pos);
    central_velocities();
    return 0;
}

short get_PvtTable(unsigned int outcount, unsigned int begin_time, unsigned int end_time,
    double *pTime, double *pPos, double *pVel, double *pAcc, short flag)
{
    unsigned int i;
    int seg = 0;
    (void)flag;
    if (knot_count < 2 || outcount == 0)
        return 1;
    for (i = 0; i < outcount; i++)
    {
        double t = outcount > 1 ? begin_time + (double)(end_time - begin_time) * i / (outcount - 1) : begin_time;
        double h, s, p0, p1, m0, m1;
        while (seg < knot_count - 2 && t > knot_time[seg + 1])
            seg++;
        h = knot_time[seg + 1] - knot_time[seg];
        s = h > 0 ? (t - knot_time[seg]) / h : 0;
        p0 = knot_pos[seg];
        p1 = knot_pos[seg + 1];
        m0 = knot_vel[seg] * h;
        m1 = knot_vel[seg + 1] * h;
        pTime[i] = t;
        pPos[i] = (2 * s * s * s - 3 * s * s + 1) * p0 + (s * s * s - 2 * s * s + s) * m0
            + (-2 * s * s * s + 3 * s * s) * p1 + (s * s * s - s * s) * m1;
        pVel[i] = h > 0 ? ((6 * s * s - 6 * s) * p0 + (3 * s * s - 4 * s + 1) * m0
            + (-6 * s * s + 6 * s) * p1 + (3 * s * s - 2 * s) * m1) / h : 0;
        pAcc[i] = h > 0 ? ((12 * s - 6) * p0 + (6 * s - 4) * m0 + (-12 * s + 6) * p1 + (6 * s - 2) * m1) / (h * h) : 0;
    }
    return 0;
}
